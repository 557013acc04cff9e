' Lazily loads a remote site hierarchy into a Windows Forms tree. The hierarchy covers webs,
' areas, lists, folders and items, and when a list view is attached the children of the node being
' loaded are mirrored into it. Each load goes through DoRead, which starts a ProcessStatusUpdater
' process; its ProcessStart handler chooses a search, a root rebuild or a node load from the
' process name and the node passed. Node loads send requests through the HttpRequestManager with
' one of the nested handler classes, whose OnCollect callbacks build SPTreeNode objects and add
' them on the control's thread through Invoke. A child of type Search labelled "Loading..." is a
' stub that keeps the expand sign visible until DoEnumeration loads the node. The counters
' _folderNodeCount and _itemsInLoadNode feed the progress percentages, and the two binding flags
' decide through IsUpdationEnabled whether the list view is updated.
Imports System.Net
Imports System.Globalization
Imports System.ComponentModel
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting.UI


    ''' <summary>
    ''' The nested handler classes reach back into this instance for processUpdater, the progress
    ''' counters, the binding flags and the view settings, so these fields are read while results
    ''' are being collected and processUpdater is replaced by each new DoRead.
    ''' </summary>
    Public Class SPTreeView

#Region " Constructor "

        Sub New()
            InitializeComponent()
        End Sub
        '------------------------------------
        Private Delegate Function AddTreeNodeDelegate(ByVal node As TreeNode) As Integer
        ''' <summary>
        ''' Both delegates are for Control.Invoke: the add delegate wraps some node collection's Add
        ''' so handlers running on the process thread add children on the control's thread, and this
        ''' one lets ClearNodes call itself back there.
        ''' </summary>
        Private Delegate Sub ClearTreeNodesDelegate(ByVal rootNode As SPTreeNode)

#End Region

#Region "Public Members"

        '------------------------------------
        Private _SubView As SPListView
        '------------------------------------
        Private _nodeType As SPTreeNodeType = SPTreeNodeType.File
        '------------------------------------
        Private _rootLevel As SPTreeNodeType = SPTreeNodeType.Root
        '------------------------------------
        Private _showByTitle As Boolean = True
        '------------------------------------
        Private _enableFolderCaching As Boolean = False
        '------------------------------------
        Private _viewQuery As SPQuery

        ''' <summary>
        ''' Attaching a list view turns on both binding flags, so IsUpdationEnabled becomes true and
        ''' later loads mirror children into it; assigning Nothing turns both off and list view
        ''' updates stop.
        ''' </summary>
        Public Property SubView() As SPListView
            Get
                Return _SubView
            End Get
            Set(ByVal value As SPListView)
                ' Assigning the instance already attached does nothing, so the list view is not
                ' cleared again.
                If Not _SubView Is value Then
                    mbooSmartBinding = Not (value Is Nothing)
                    bSmartRefresh = mbooSmartBinding
                    _SubView = value
                    ' A newly attached view shares this tree's image list, receives a back
                    ' reference and is reset to its default content; ChangeSubView does the same
                    ' except the reset.
                    If IsUpdationEnabled Then
                        _SubView.SmallImageList = Me.SPTreeViewImageList
                        _SubView.SPTreeView = Me
                        _SubView.ClearAndLoadDefault()
                    End If
                End If
            End Set
        End Property

#Region "Method: ChangeSubView()"
        ''' <summary>Represents the listview on which the contents to be bound.
        ''' including the imagelist of treeview for listview</summary>
        ''' <remarks></remarks>
        Public Sub ChangeSubView(ByVal value As SPListView)
            ' Same steps as the SubView setter except that ClearAndLoadDefault is not called, so
            ' the new list view keeps its items until the next DoEnumeration clears them.
            If Not _SubView Is value Then
                mbooSmartBinding = Not (value Is Nothing)
                bSmartRefresh = mbooSmartBinding
                _SubView = value
                If IsUpdationEnabled Then
                    _SubView.SmallImageList = Me.SPTreeViewImageList
                    _SubView.SPTreeView = Me
                End If
            End If
        End Sub
#End Region

        ''' <summary>
        ''' Starts as Root; MakeRootNode changes it to Library, after which the EnumerationLevel
        ''' setter only accepts deeper levels.
        ''' </summary>
        Public ReadOnly Property RootNodeLevel() As SPTreeNodeType
            Get
                Return _rootLevel
            End Get
        End Property

        ''' <summary>
        ''' Limits how deep loading goes: LoadNodeContent, LoadLibraryOnly and the handlers compare
        ''' node types against it, relying on SPTreeNodeType being ordered from Web through Library
        ''' and Folder to File.
        ''' </summary>
        Public Property EnumerationLevel() As SPTreeNodeType
            Get
                Return _nodeType
            End Get
            Set(ByVal Value As SPTreeNodeType)
                ' Values outside Web..File are rejected, and so are values not above the root
                ' level; with the root level at Library, setting Library throws while Folder or
                ' File is stored.
                If Value < SPTreeNodeType.Web Or Value > SPTreeNodeType.File Then
                    Throw New ApplicationException("Enumeration level should be in (site (including sub site) to Library)")
                Else
                    If Value > _rootLevel Then
                        _nodeType = Value
                    Else
                        Throw New ApplicationException("Enumeration level should be greater than root node level")
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Chooses title or URL as the text of site, area and web nodes; list, folder and item
        ''' nodes ignore it.
        ''' </summary>
        Public Property ShowByTitle() As Boolean
            Get
                Return _showByTitle
            End Get
            Set(ByVal Value As Boolean)
                _showByTitle = Value
            End Set
        End Property

        ''' <summary>
        ''' Every remote lookup and collect request in this class goes through this manager, and its
        ''' VersionFamily chooses between the Soap and CSOM paths, so it must be set before Load.
        ''' </summary>
        Public Property RequestManager() As HttpRequestManager

        ''' <summary>
        ''' Resolved by InitializeRootNode into the first tree node, and passed to
        ''' SearchResultHandler as the URL for searches.
        ''' </summary>
        Public Property RootUrl() As String

#Region " ViewID Property: A unique identifier represents the list view by which items or folders are sorted in Listview"

        ''' <summary>
        ''' A unique identifier represents the list view by which items or folders are sorted in Listview
        ''' </summary>
        ''' <remarks></remarks>
        Public currentViewGuid As Guid

        ''' <summary>
        '''Defines the view of the listview. By default the view will be of default view defined in the treeview
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ViewID() As Guid
            Get
                ' Returns the same field that ListItemCollectHandler.ViewGuid sends with item
                ' requests; LoadLibraryContent overwrites it whenever a different list is opened.
                Return currentViewGuid
            End Get
            Set(ByVal value As Guid)
                currentViewGuid = value
            End Set
        End Property
#End Region

        '------------------------------------
        Public isRecursiveAllView As Boolean = False
        '------------------------------------
        Public WebFullUrl As String = "/"

        ''' <summary>
        ''' When set, ListItemCollectHandler uses this query for item requests instead of its
        ''' default sorted query, and sets IncludeMandatoryColumns on this same object.
        ''' </summary>
        Public Property ViewQuery() As SPQuery
            Get
                Return _viewQuery
            End Get
            Set(ByVal Value As SPQuery)
                _viewQuery = Value
            End Set
        End Property

        ''' <summary>
        ''' Becomes true when the user cancels a load; Reload and every selection change set it back
        ''' to false.
        ''' </summary>
        Public ReadOnly Property CanResume() As Boolean
            Get
                Return mbooResumed
            End Get
        End Property

        ''' <summary>
        ''' When true, LoadNodeContent shows the child nodes a library or folder already has and
        ''' fetches only its files, instead of clearing and reloading everything.
        ''' </summary>
        Public Property EnableFolderCaching() As Boolean
            Get
                Return _enableFolderCaching
            End Get
            Set(ByVal Value As Boolean)
                _enableFolderCaching = Value
            End Set
        End Property

        ''' <summary>
        ''' When true, InitializeRootNode builds an Area root for a web that reports an area ID; the
        ''' default is true.
        ''' </summary>
        Public Property UsePortalAreaHierarchy() As Boolean
            Get
                Return _usePortalAreaHierarchy
            End Get
            Set(ByVal Value As Boolean)
                _usePortalAreaHierarchy = Value
            End Set
        End Property

        ''' <summary>
        ''' Passed to the server side through ListCollectHandler.CollectLibrariesOnly when lists are
        ''' collected.
        ''' </summary>
        Public Property LoadLibrariesOnly() As Boolean
            Get
                Return _loadLibrariesOnly
            End Get
            Set(ByVal Value As Boolean)
                _loadLibrariesOnly = Value
            End Set
        End Property

#Region "Property: SearchQuery - this property uses the Query Object of Search namespace to perform search"

        '------------------------------------
        Private _searchQuery As Search.Query

        ''' <summary>
        ''' Query that PerformSearch hands to SearchResultHandler when LoadSearchResults runs.
        ''' </summary>
        Public Property SearchQuery() As Search.Query
            Get
                Return _searchQuery
            End Get
            Set(ByVal Value As Search.Query)
                _searchQuery = Value
            End Set
        End Property
#End Region

#Region " Property: SearchServiceType - Load the search result based on the SearchFetchType Property and search query property"

        '------------------------------------
        Private _searchServiceType As SearchServiceType

        ''' <summary>
        ''' Search service that PerformSearch hands to SearchResultHandler together with
        ''' SearchQuery.
        ''' </summary>
        Public Property SearchServiceType() As SearchServiceType

            Get

                Return _searchServiceType

            End Get

            Set(ByVal value As SearchServiceType)

                _searchServiceType = value

            End Set

        End Property

#End Region

#End Region

#Region " Private Members "

        '------------------------------------
        Private _usePortalAreaHierarchy As Boolean = True
        '------------------------------------
        Private _loadLibrariesOnly As Boolean = False
        '------------------------------------
        Private mbooSmartBinding As Boolean = False
        '------------------------------------
        Private bSmartRefresh As Boolean = False
        '------------------------------------
        Private mbooLoadEventHandler As Boolean = False
        '------------------------------------
        Private mbooResumed As Boolean = False
        '------------------------------------
        Friend _viewGuid As Guid
        '------------------------------------
        Friend _libraryViewCollection As SPViewCollection
        '------------------------------------
        Friend _listTemplate As Integer
        '------------------------------------
        Friend _webVersion As SPVersion
        '------------------------------------
        Private WithEvents processUpdater As ProcessStatusUpdater

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' An empty process name with no node makes the ProcessStart handler call
        ''' InitializeRootNode, which rebuilds the tree from RootUrl.
        ''' </summary>
        Public Sub Load()
            DoRead(Nothing, "")
        End Sub

        ''' <summary>
        ''' The process name "search" makes the ProcessStart handler run PerformSearch instead of
        ''' loading a node.
        ''' </summary>
        Public Sub LoadSearchResults()
            DoRead(Nothing, "search")
        End Sub

        ''' <summary>
        ''' Forces a fresh load of rootNode; F5 uses it. A Nothing node is ignored.
        ''' </summary>
        Public Sub Reload(ByVal rootNode As SPTreeNode)
            If Not rootNode Is Nothing Then
                ' Dummy node added for displaying plus sign for node designer
                rootNode.Nodes.Clear()
                ' The new stub becomes the first child, so DoEnumeration takes its stub path: the
                ' node is reloaded through LoadLibraryOnly and the stub is removed afterwards.
                rootNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Refreshing..."))
                ' Clearing the resume flag lets DoEnumeration reset the list view and keeps the
                ' reload from being sent as a resumed request.
                mbooResumed = False
                DoEnumeration(rootNode)
            End If
        End Sub

        ''' <summary>
        ''' Enumerates rootNode without touching its children, so its current first child decides
        ''' which path DoEnumeration takes.
        ''' </summary>
        Public Sub TryLoad(ByVal rootNode As SPTreeNode)
            If Not rootNode Is Nothing Then
                DoEnumeration(rootNode)
            End If
        End Sub

        ''' <summary>
        ''' Selecting the parent raises OnAfterSelect, which enumerates it again when a list view is
        ''' bound; at the top level the parent is Nothing and nothing happens.
        ''' </summary>
        Public Sub GoBack()
            Dim parentNode As SPTreeNode = Me.SelectedNode.Parent
            If Not parentNode Is Nothing Then
                parentNode.EnsureVisible()
                Me.SelectedNode = parentNode
            End If
        End Sub

#End Region

#Region "Method: MakeRootNode()- This method is used to make the initial root node for the Tree"

        ''' <summary>
        ''' Replaces the whole tree with a single library node and fixes the root level at Library.
        ''' The node must be a Library and EnumerationLevel must be deeper than Library; otherwise,
        ''' or for Nothing, an ApplicationException is thrown.
        ''' </summary>
        Public Sub MakeRootNode(ByVal libraryNode As SPTreeNode)

            ' do not allow this method if the node is not library and trying to load root node specified above that level
            If Not libraryNode Is Nothing AndAlso libraryNode.Type = SPTreeNodeType.Library AndAlso libraryNode.Type < Me.EnumerationLevel Then
                ' Its children are replaced by one stub so the first expand or select loads it
                ' from the server.
                libraryNode.Nodes.Clear()
                libraryNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))


                Me.Nodes.Clear()
                ' The list view is emptied too, since its items belonged to the old tree.
                If IsUpdationEnabled Then Me.SubView.ClearAndLoadDefault()

                Me.Nodes.Add(libraryNode)
                ' From here RootNodeLevel reports Library and the EnumerationLevel setter rejects
                ' Library or shallower levels.
                _rootLevel = SPTreeNodeType.Library
            Else
                Throw New ApplicationException("Could not be set the SPRootNode")
            End If

        End Sub
#End Region

#Region " Private Methods "

#Region "Method: ClearNodes()- This method is used to clear all the Treenodes in the treeview"

        ''' <summary>
        ''' Clears rootNode's children, or the whole tree when rootNode is Nothing. Called from the
        ''' process thread it re-enters itself through Invoke so the collection changes on the
        ''' control's thread; failures are logged, not thrown.
        ''' </summary>
        Private Sub ClearNodes(ByVal rootNode As SPTreeNode)
            Try

                If Me.InvokeRequired Then
                    Me.Invoke(New ClearTreeNodesDelegate(AddressOf ClearNodes), New Object() {rootNode})
                Else
                    If Not rootNode Is Nothing Then
                        rootNode.Nodes.Clear()
                    Else
                        Me.Nodes.Clear()
                    End If
                End If
            Catch e As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "ClearNodes", e.Message)
            End Try
        End Sub

#End Region

#Region "Method: PerformSearch()- This metod is used to perform search by using query property"

        ''' <summary>
        ''' Runs inside the process started by LoadSearchResults: shows an indeterminate status,
        ''' then sends one CollectSearchResult request whose hits arrive in
        ''' SearchResultHandler.OnCollect. Failures are logged under the name LoadSearchResults.
        ''' </summary>
        Private Sub PerformSearch()
            Try
                processUpdater.MarqueeStyle = True
                processUpdater.OnProcessStatusUpdate("Processing your search query. This may take a few minutes depending on the number of matching results. Please wait...")

                ' The handler's constructor uses processUpdater, so it can only be built while a
                ' process is running, as it is here.
                Dim requestData As New SearchResultHandler(Me, RootUrl, SearchQuery, SearchServiceType)

                Me.RequestManager.SendRequest(RequestType.CollectSearchResult, requestData, False, "")

            Catch e As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadSearchResults", e.Message)
            End Try
        End Sub

#End Region

#Region "List change event"

        ''' <summary>
        ''' Raised by LoadLibraryContent each time a list other than the last one loaded is opened.
        ''' Handlers may set SubViewID and Recurse on the arguments; what they leave there becomes
        ''' currentViewGuid and isRecursiveAllView for the item request that follows.
        ''' </summary>
        Public Event ListChange(ByVal sender As Object, ByVal e As ListChangeEventArgs)

#End Region

#Region "Event Handler for Process Start and Process Cancel"

        ''' <summary>
        ''' Dispatches every load started by DoRead. A node in ProcessStartInfo means a node load;
        ''' no node means a whole-tree load, which is a search when the process name is "search" and
        ''' a root rebuild otherwise.
        ''' </summary>
        Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processUpdater.ProcessStart
            Try
                ' Painting of the tree, and of the list view when bound, is suspended for the
                ' whole load and resumed in Finally, so single node additions do not each repaint.
                RunOnControlThread(Sub()
                                       Me.BeginUpdate()
                                       If Me.IsUpdationEnabled Then Me.SubView.BeginUpdate()
                                   End Sub)

                'Find the process start information object
                If Not e.ProcessStartInfo Is Nothing Then
                    ' Nodes reached through a stub (mbooLoadEventHandler) or after a cancel
                    ' (mbooResumed) go to LoadLibraryOnly; otherwise LoadNodeContent decides
                    ' whether to reuse existing children or reload.
                    If TypeOf e.ProcessStartInfo Is SPTreeNode Then
                        Dim parentNode As SPTreeNode = CType(e.ProcessStartInfo, SPTreeNode)
                        If mbooLoadEventHandler OrElse mbooResumed Then
                            LoadLibraryOnly(parentNode)
                        Else
                            LoadNodeContent(parentNode)
                        End If
                    End If
                Else
                    If e.ProcessName = "search" Then
                        Me.PerformSearch()
                    Else
                        ' Normal enumeration
                        InitializeRootNode()
                    End If
                End If
            Catch ex As Exception

                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "processStatusUpdater_ProcessStart", ex.Message)
            Finally
                RunOnControlThread(Sub()
                                       If Me.IsUpdationEnabled Then Me.SubView.EndUpdate()
                                       Me.EndUpdate()
                                   End Sub)
            End Try
        End Sub

        ' ProcessStart is raised on the status dialog's thread; BeginUpdate, EndUpdate and Refresh
        ' are window calls, so they run on the control's thread, as the node additions do.
        Private Sub RunOnControlThread(ByVal work As MethodInvoker)
            If Me.InvokeRequired Then Me.Invoke(work) Else work()
        End Sub

        ''' <summary>
        ''' Runs when the user cancels the status dialog. The flag set here makes the next
        ''' ProcessStart use LoadLibraryOnly, keeps DoEnumeration from clearing the list view and is
        ''' passed on to SendRequest by LoadLibraryContent; only the CollectFolderContent request is
        ''' cancelled.
        ''' </summary>
        Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processUpdater.ProcessCancel
            e.Cancel = False
            mbooResumed = True
            ' cancel the collect request (cancel this request only)
            Me.RequestManager.CancelRequest(RequestType.CollectFolderContent)
        End Sub

#End Region

#Region "Method: InitializeRoodNode()- This method is used to create the root node using RootURL property and add the node to the treeview."

        ''' <summary>
        ''' Rebuilds the tree from RootUrl as one root node whose type follows what the URL points
        ''' at: a web (as Site or Area), a list or a folder. Every root gets a stub child so the
        ''' first expand loads it; any other kind of URL shows a message instead.
        ''' </summary>
        Private Sub InitializeRootNode()

            Dim rootNode As SPTreeNode = Nothing

            Try
                processUpdater.MarqueeStyle = True
                ' The whole tree is emptied first; this runs on the process thread, so ClearNodes
                ' marshals the clear.
                ClearNodes(Nothing)

                Dim objType As RemoteObjectType = RemoteObjectType.Web
                Dim webObject As Object = Nothing
                ' Both branches ask Soap for the object; only newer servers fall back, when
                ' objType comes back Unknown, to fetching the URL through CSOM and treating it as
                ' a web.
                If RequestManager.VersionFamily < SPVersionFamily.SharePoint2007 Then
                    webObject = RequestManager.Soap.GetRemoteObject(Me.RootUrl, objType)
                Else
                    webObject = RequestManager.Soap.GetRemoteObject(Me.RootUrl, objType)
                    If objType = RemoteObjectType.Unknown Then
                        objType = RemoteObjectType.Web
                        webObject = RequestManager.CSOM.GetRemoteWeb(Me.RootUrl)
                    End If
                End If
                Select Case objType
                    Case RemoteObjectType.Web
                        Dim web As SPWeb = webObject

                        Dim siteUrl As String = web.Url
                        Dim titleOrName As String = web.Title

                        Dim homeAreaID As Guid = Guid.Empty
                        Dim areaID As Guid = Guid.Empty

                        ' Area IDs are looked up only for a SharePoint2003 web inside a portal
                        ' site; any failure is logged and leaves areaID empty, so a plain Site
                        ' node is built.
                        Try
                            If web.Version.Family = SPVersionFamily.SharePoint2003 AndAlso SPSite.InPortalSite(web.Url, RequestManager) Then
                                homeAreaID = RequestManager.Soap.GetHomeAreaID(web.Url)
                                areaID = RequestManager.Soap.GetAreaID(web.Url)
                            End If
                        Catch ex As Exception
                            areaID = Guid.Empty
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "InitializeRootNode", "Detecting area", web.Url, ex.Message)
                        End Try

                        ' An Area root needs both the portal hierarchy option and a found area ID;
                        ' it gets the PortalSite image when it is the home area and the Area image
                        ' otherwise.
                        If UsePortalAreaHierarchy And Not areaID.Equals(Guid.Empty) Then
                            rootNode = New SPTreeNode(SPTreeNodeType.Area, CStr(IIf(ShowByTitle, titleOrName, siteUrl)), areaID, siteUrl, "", "/")
                            rootNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))
                            rootNode.ToolTipText = "URL: " + siteUrl + vbCrLf + _
                                     "Title: " + titleOrName + vbCrLf + _
                                     "Name: " + siteUrl
                            If areaID.Equals(homeAreaID) Then
                                rootNode.SetImageInfo(SPTreeNodeType.PortalSite)
                            Else
                                rootNode.SetImageInfo(SPTreeNodeType.Area)
                            End If
                        Else
                            rootNode = New SPTreeNode(SPTreeNodeType.Site, CStr(IIf(ShowByTitle, titleOrName, siteUrl)), siteUrl)
                            rootNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))
                            rootNode.ToolTipText = "URL: " + siteUrl + vbCrLf + _
                                     "Title: " + titleOrName + vbCrLf + _
                                     "Name: " + siteUrl
                            rootNode.SetImageInfo(SPTreeNodeType.Site)
                        End If

                    ' A list root is a Library node carrying the list ID, parent web URL,
                    ' server-relative URL and web full URL; its tooltip is the web URL plus the
                    ' list title.
                    Case RemoteObjectType.List
                        Dim list As SPList = webObject
                        rootNode = New SPTreeNode(SPTreeNodeType.Library, _
                                                  list.Title, list.ID, list.ParentWeb.Url, _
                                                  list.OriginalServerRelativeUrl, list.WebFullUrl)
                        rootNode.ToolTipText = list.ParentWeb.Url & "/" & list.Title
                        rootNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))
                    ' A folder root also sets WebFullUrl, which ListItemCollectHandler copies into
                    ' the folder and file nodes it creates beneath it.
                    Case RemoteObjectType.Folder
                        Dim folder As SPFolder = webObject
                        WebFullUrl = folder.ContainingList.WebFullUrl
                        rootNode = New SPTreeNode(SPTreeNodeType.Folder, _
                                                  folder.Title, _
                                                  folder.ContainingList.ID, _
                                                  folder.ParentWeb.Url, _
                                                  folder.RelativeUrl, folder.ContainingList.WebFullUrl)
                        rootNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))
                    ' In these two cases no root node is built; the message is parented to the
                    ' status dialog.
                    Case RemoteObjectType.Port
                        MessageBox.Show(processUpdater.UpdaterUI, "Please specify the url which belongs to any web, area, list or folder.", ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case RemoteObjectType.Unknown
                        MessageBox.Show(processUpdater.UpdaterUI, "The required object could not be found. Please ensure the given url is correct.", ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Select
                ' The node is added through Invoke because this method runs on the process thread.
                Me.Invoke(New AddTreeNodeDelegate(AddressOf Me.Nodes.Add), New Object() {rootNode})

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "InitializeRootNode", ex.Message)
            Finally
                ' Painting resumes and the tree repaints whether or not the root was resolved, and
                ' the status display leaves marquee mode.
                RunOnControlThread(Sub()
                                       Me.EndUpdate()
                                       MyBase.Refresh()
                                   End Sub)
                processUpdater.MarqueeStyle = False
            End Try
        End Sub

#End Region

#Region "Method: LoadRootAreaContent()"

        Private Sub LoadRootAreaContent(ByVal rootNode As SPTreeNode)

        End Sub

#End Region

#Region "Method: LoadPortalSiteContent()"

        Private Sub LoadPortalSiteContent(ByVal rootNode As SPTreeNode)

        End Sub

#End Region

#Region "Method: LoadAllAreas()"

        ''' <summary>
        ''' Sends one CollectSubArea request; AreaCollectHandler adds each reported area under
        ''' rootNode, counting progress on from the current _itemsInLoadNode.
        ''' </summary>
        Private Sub LoadAllAreas(ByVal rootNode As SPTreeNode)

            Dim areaHandler As New AreaCollectHandler(Me, rootNode)
            Me.RequestManager.SendRequest(RequestType.CollectSubArea, areaHandler, False, "")

        End Sub
#End Region

#Region "Method: LoadAllVirtualServers()"

        Private Sub LoadAllVirtualServers(ByVal rootNode As SPTreeNode)

        End Sub
#End Region

#Region "Method: LoadAllWebs()"

        ''' <summary>
        ''' Sends one CollectSubWeb request for parentNode's URL; WebCollectHandler adds each subweb
        ''' as a child. A RemotingException shows which account lacks rights (from securitycontext)
        ''' and is logged with its inner message; other errors are only logged.
        ''' </summary>
        Private Sub LoadAllWebs(ByVal parentNode As SPTreeNode, ByVal web As SPWeb)
            Dim siteHandler As WebCollectHandler = Nothing
            Try
                siteHandler = New WebCollectHandler(Me, parentNode)
                Me.RequestManager.SendRequest(RequestType.CollectSubWeb, siteHandler, False, "")
            Catch ex1 As RemotingException
                MessageBox.Show(processUpdater.UpdaterUI, "Unable to enumerate the sites. Please ensure " + securitycontext() + " has sufficient rights in the sites that could not be loaded.", ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllWebs", ex1.Message, ex1.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllWebs", ex.Message)
            Finally
                siteHandler = Nothing
            End Try
        End Sub

#End Region

#Region "Method: LoadAllLibraries()"

        ''' <summary>
        ''' Sends one CollectList request for parentNode's URL, handled by ListCollectHandler;
        ''' errors are treated as in LoadAllWebs, with a message about lists.
        ''' </summary>
        Private Sub LoadAllLibraries(ByVal parentNode As SPTreeNode, ByVal web As SPWeb)
            Dim listHandler As ListCollectHandler = Nothing
            Try

                listHandler = New ListCollectHandler(Me, parentNode)
                Me.RequestManager.SendRequest(RequestType.CollectList, listHandler, False, "")

            Catch ex1 As RemotingException
                MessageBox.Show(processUpdater.UpdaterUI, "Unable to enumerate the lists. Please ensure " + securitycontext() + " has sufficient rights in the site that could not be loaded.", ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllLibraries", ex1.Message, ex1.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllLibraries", ex.Message)
            Finally
                listHandler = Nothing
            End Try
        End Sub

#End Region

#Region "Method: LoadAllFolders()"

        ''' <summary>
        ''' Adds one Folder node with a stub child for each subfolder of folder, read straight from
        ''' its SubFolders collection, to parentNode and, when bound, to the list view. A Nothing
        ''' folder adds nothing; errors are logged.
        ''' </summary>
        Private Sub LoadAllFolders(ByVal parentNode As SPTreeNode, ByVal web As SPWeb, ByVal folder As SPFolder)

            If Not folder Is Nothing Then

                Dim subFolders As SPFolderCollection = Nothing
                Dim targetUrl As String
                Try
                    subFolders = folder.SubFolders
                    If Not subFolders Is Nothing Then
                        ' Progress counts on from _itemsInLoadNode: with it at 10 and
                        ' _folderNodeCount at 100, the third subfolder reports 13 percent.
                        Dim counter As Integer = _itemsInLoadNode
                        For Each subfolder As SPFolder In subFolders
                            counter += 1
                            ' Subfolders named Forms, _t or _w, in any letter case, fall into the
                            ' empty branch and get no node, though they still advance the counter.
                            If String.Compare(subfolder.Name, "Forms", True) = 0 OrElse String.Compare(subfolder.Name, "_t", True) = 0 OrElse String.Compare(subfolder.Name, "_w", True) = 0 Then
                            Else
                                ' The node URL is the web URL and the subfolder's URL joined by a
                                ' slash.
                                targetUrl = String.Concat(web.Url, "/", subfolder.Url)
                                Dim folderNode As New SPTreeNode(SPTreeNodeType.Folder, _
                                                                 subfolder.Name, targetUrl)
                                folderNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))
                                processUpdater.OnProcessStatusUpdate(String.Concat("Loading folder '", targetUrl, "'"), counter / _folderNodeCount * 100)
                                Me.Invoke(New AddTreeNodeDelegate(AddressOf parentNode.Nodes.Add), New Object() {folderNode})
                                If IsUpdationEnabled Then
                                    Me.SubView.AddNode(folderNode)
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllFolders", ex.Message)
                End Try
            End If
        End Sub

#End Region

#Region "Method: Load All Files() - Load all files within a folder/list"

        ''' <summary>
        ''' Fills the list view, not the tree, with the files of folder; nothing happens unless a
        ''' list view is bound, and a message is shown when list or folder is Nothing.
        ''' </summary>
        Private Sub LoadAllFiles(ByVal web As SPWeb, ByVal list As SPList, ByVal folder As SPFolder)
            If Me.IsUpdationEnabled Then
                If Not list Is Nothing And Not folder Is Nothing Then
                    Try
                        Dim files As SPFileCollection
                        Dim eachFileNode As SPTreeNode
                        Dim eachFile As SPFile

                        'Raise the event before loading the files
                        Dim beforeFilesLoad As New BeforeFilesLoadEventArgs
                        ' Handlers of OnBeforeFilesLoad fill ColumnHeaders; only SPColumnHeader
                        ' entries become list view columns, anything else is skipped.
                        Me.SubView.OnBeforeFilesLoad(beforeFilesLoad)

                        ' Add columns info to the listview
                        Dim columnEnumerator As IEnumerator = beforeFilesLoad.ColumnHeaders.GetEnumerator()
                        While columnEnumerator.MoveNext()
                            If TypeOf columnEnumerator.Current Is SPColumnHeader Then Me.SubView.AddColumn(CType(columnEnumerator.Current, SPColumnHeader))
                        End While

                        files = folder.Files


                        Dim counter As Integer = _itemsInLoadNode
                        For Each eachFile In files
                            counter += 1
                            processUpdater.OnProcessStatusUpdate(String.Concat("Loading file '", eachFile.Url, "'"), counter / _folderNodeCount * 100)
                            eachFileNode = New SPTreeNode(SPTreeNodeType.File, eachFile.Name, web.Url + "/" + eachFile.Url)

                            'Raise the event to generate metadata information for each file
                            Dim metadata As New BeforeFileAddEventArgs(eachFile)
                            ' Handlers of OnBeforeFileAdd supply the column values shown beside
                            ' each file in the list view.
                            Me.SubView.OnBeforeFileAdd(metadata)
                            Me.SubView.AddNode(eachFileNode, metadata.ColumnValues)
                        Next
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllFiles", ex.Message)
                    End Try
                Else
                    MessageBox.Show(processUpdater.UpdaterUI, "List or folder object is nothing", ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End Sub

#End Region

#Region "Method: LoadAreaContent()"

        ''' <summary>
        ''' Loads the subareas and then, when EnumerationLevel reaches Library, the lists of an Area
        ''' node. Progress runs against a fixed total of 100, with areas counting from 0 and lists
        ''' from 10, so the first list reports 11 percent. The web fetched here is closed in Finally
        ''' even after a failure.
        ''' </summary>
        Private Sub LoadAreaContent(ByVal area As SPTreeNode)

            If Not area Is Nothing AndAlso area.Type = SPTreeNodeType.Area Then
                Dim rootArea As SPWeb = Nothing

                processUpdater.OnProcessStatusUpdate("Loading '" & area.Url & "'")
                Try
                    rootArea = RequestManager.Soap.GetRemoteWeb(area.Url, Nothing)
                    _folderNodeCount = 100

                    processUpdater.OnProcessStatusUpdate("Loading areas in '" & area.Url & "'")
                    '----------------To resume the treeview, nodecount is initialized to zero
                    '----------------when Load entire web is selected---------------------

                    _itemsInLoadNode = 0

                    LoadAllAreas(area)

                    processUpdater.OnProcessStatusUpdate("Loading lists in '" & area.Url & "'", -1)
                    _itemsInLoadNode = 10

                    'Load all the libraries
                    If Me.EnumerationLevel >= SPTreeNodeType.Library Then
                        LoadAllLibraries(area, rootArea)
                    End If

                    processUpdater.OnProcessStatusUpdate("Loading lists in '" & area.Url & "'", 100)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAreaContent", ex.Message)
                Finally
                    If Not rootArea Is Nothing Then
                        rootArea.Close()
                        rootArea = Nothing
                    End If
                End Try

            End If
        End Sub

#End Region

#Region "Method: LoadSiteContent()"

        ''' <summary>
        ''' Loads the subwebs and then the lists of a Site or Web node, each phase gated by
        ''' EnumerationLevel, against a fixed progress total of 100 with lists counting from 10.
        ''' Older servers are read through Soap, others through CSOM; a Nothing web loads nothing.
        ''' </summary>
        Private Sub LoadSiteContent(ByVal site As SPTreeNode)

            If Not site Is Nothing AndAlso (site.Type = SPTreeNodeType.Site Or site.Type = SPTreeNodeType.Web) Then
                Dim rootSite As SPWeb = Nothing

                processUpdater.OnProcessStatusUpdate("Loading '" & site.Url & "'")
                Try
                    If RequestManager.VersionFamily < SPVersionFamily.SharePoint2007 Then
                        rootSite = RequestManager.Soap.GetRemoteWeb(site.Url, Nothing)
                    Else
                        rootSite = RequestManager.CSOM.GetRemoteWeb(site.Url)
                    End If
                    If Not rootSite Is Nothing Then
                        _folderNodeCount = 100

                        '----------------To resume the treeview, nodecount is initialized to zero
                        '----------------when Load entire web is selected---------------------
                        _itemsInLoadNode = 0
                        'Load all the sites
                        If EnumerationLevel >= SPTreeNodeType.Web Then
                            LoadAllWebs(site, rootSite)
                        End If

                        'Load all the libraries
                        processUpdater.OnProcessStatusUpdate("Loading lists in '" & site.Url & "'", -1)
                        _itemsInLoadNode = 10

                        If EnumerationLevel >= SPTreeNodeType.Library Then
                            LoadAllLibraries(site, rootSite)
                        End If

                        processUpdater.OnProcessStatusUpdate("Loading lists in '" & site.Url & "'", 100)
                    End If
                Catch ex As Exception
                    ' Errors inside LoadAllWebs and LoadAllLibraries are caught there and do not
                    ' reach this handler; failures such as fetching the web end here, with a
                    ' message naming the rights the account from securitycontext needs.
                    Dim securityMessage As String = securitycontext()
                    MessageBox.Show(processUpdater.UpdaterUI, "Unable to enumerate the sites. Please ensure " + securityMessage + " has the following rights at web application level." + vbCrLf +
                                    vbTab + "- Browse Directories" + vbCrLf + vbTab + "- View Items",
                                    ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadSiteContent", securityMessage, ex.Message)

                Finally
                    ' The web is closed whatever happened, but only if it was obtained.
                    If Not rootSite Is Nothing Then rootSite.Close()
                    rootSite = Nothing
                End Try
            End If

        End Sub

#End Region

#Region "Method: LoadLibraryContent()"

        ''' <summary>
        ''' Requests the items of a Library node, or of a Folder node when the view is not
        ''' recursive. When the list differs from the one loaded last, its metadata and views are
        ''' read and ListChange is raised first. Cancel is allowed only while this runs.
        ''' </summary>
        Private Sub LoadLibraryContent(ByVal libraryNode As SPTreeNode, Optional ByVal folderModeonly As Boolean = False)

            If Not libraryNode Is Nothing AndAlso (libraryNode.Type = SPTreeNodeType.Library Or (libraryNode.Type = SPTreeNodeType.Folder And Not Me.isRecursiveAllView)) Then
                Dim rootNode As SPWeb = Nothing
                Dim rootFolder As SPFolder = Nothing
                Dim list As SPList = Nothing
                processUpdater.CanCancel = True
                processUpdater.OnProcessStatusUpdate("Loading '" & libraryNode.Url & "'")
                Try
                    If True Then
                        ' A fixed total of 1000 is used for progress and saved in the node's Tag,
                        ' where LoadNodeContent reads it back when folder caching is on.
                        _folderNodeCount = 1000

                        '----------------To resume the treeview, nodecount is initialized to zero
                        '----------------when Load entire web is selected---------------------

                        _itemsInLoadNode = 0

                        libraryNode.Tag = _folderNodeCount

                        'Make sure the view id is for currently loaded library
                        If Not _viewGuid.Equals(libraryNode.Guid) Then
                            ' _viewGuid holds the ID of the list loaded last; folder nodes carry
                            ' their list's ID, so opening another folder of the same list skips
                            ' this block and keeps the chosen view.
                            _viewGuid = libraryNode.Guid

                            Dim allWebObj As SPWeb = Nothing
                            ' Servers above the SharePoint2003 family are read through CSOM, older
                            ' ones through Soap.
                            If RequestManager.VersionFamily > SPVersionFamily.SharePoint2003 Then
                                allWebObj = RequestManager.CSOM.GetRemoteWeb(libraryNode.Url)
                            Else
                                allWebObj = RequestManager.Soap.GetRemoteWeb(libraryNode.Url, Nothing)
                            End If
                            If Not allWebObj Is Nothing Then
                                _webVersion = allWebObj.Version
                                ' The list is found by ID in the web at libraryNode.Url; its web
                                ' full URL and template are kept for the item nodes and for the
                                ' folder check below.
                                list = allWebObj.Lists(_viewGuid)
                                WebFullUrl = list.WebFullUrl
                                _listTemplate = list.ServerTemplate
                                _libraryViewCollection = New SPViewCollection(libraryNode.Url, list)
                                ' The CollectView request fills _libraryViewCollection, which
                                ' ListChange handlers receive through the event arguments.
                                RequestManager.SendRequest(RequestType.CollectView, _libraryViewCollection, False, "")
                                currentViewGuid = Guid.Empty
                                isRecursiveAllView = False

                                Dim args As New ListChangeEventArgs(_libraryViewCollection)
                                args.CurrentSubView = Me.SubView
                                args._baseType = list.BaseType
                                args._listUrl = list.AbsoluteUrl
                                args._listType = list.ServerTemplate

                                ' The view ID and recursion used for the coming item request are
                                ' whatever the handlers leave in args after the event.
                                RaiseEvent ListChange(Me, args)
                                currentViewGuid = args.SubViewID
                                isRecursiveAllView = args.Recurse
                            End If
                        End If

                        ' Load list items

                        Dim listHandler As New ListItemCollectHandler(Me, libraryNode)
                        ' A Folder node in a list whose template is 108 is always loaded with
                        ' CollectFilesOnly alone.
                        If libraryNode.Type = SPTreeNodeType.Folder AndAlso _listTemplate = 108 Then
                            folderModeonly = True
                        End If
                        ' Folder mode sends only CollectFilesOnly; otherwise CollectFolderContent
                        ' is sent and, above SharePoint2003, CollectFilesOnly too, both with the
                        ' same handler. mbooResumed goes along as the third argument.
                        If folderModeonly Then
                            Me.RequestManager.SendRequest(RequestType.CollectFilesOnly, listHandler, mbooResumed, "")
                        Else
                            Me.RequestManager.SendRequest(RequestType.CollectFolderContent, listHandler, mbooResumed, "")
                            If Me.RequestManager.VersionFamily > SPVersionFamily.SharePoint2003 Then
                                Me.RequestManager.SendRequest(RequestType.CollectFilesOnly, listHandler, mbooResumed, "")
                            End If
                        End If

                    Else
                        MessageBox.Show(processUpdater.UpdaterUI, "The folder that would hold URL " + Pelvera.Windows.Application.Text.StringFormat.Quotes(libraryNode.Url) + " does not exist on the server", ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadLibraryContent", "The folder that would hold URL " + Pelvera.Windows.Application.Text.StringFormat.Quotes(libraryNode.Url) + " does not exist on the server")
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadLibraryContent", ex.Message)
                Finally
                    processUpdater.CanCancel = False
                End Try

            End If

        End Sub

#End Region

#Region "Method: LoadNodeContent()"

        ''' <summary>
        ''' Fills the list view from node, only while a list view is bound and the node is no deeper
        ''' than EnumerationLevel. Libraries and folders are reloaded from the server, or with
        ''' caching replayed and topped up with files; webs and areas are reloaded when loading
        ''' stops at Library; otherwise their existing children are just copied into the list view.
        ''' </summary>
        Private Sub LoadNodeContent(ByVal Node As SPTreeNode)
            If Not Node Is Nothing AndAlso Me.IsUpdationEnabled Then
                Dim bCounter As Integer = 0
                Try

                    If Node.Type <= Me.EnumerationLevel Then
                        _itemsInLoadNode = 0

                        bCounter = _itemsInLoadNode

                        ' Clear the existing node content and reload
                        If Node.Type = SPTreeNodeType.Library Or Node.Type = SPTreeNodeType.Folder Then
                            If EnableFolderCaching Then
                                ' The total that LoadLibraryContent saved in Tag drives progress;
                                ' a node never loaded has no Tag, CInt gives 0 and progress
                                ' updates are skipped.
                                _folderNodeCount = CInt(Node.Tag)
                                If Node.Type <= Me.EnumerationLevel Then
                                    Dim treeNode As SPTreeNode = CType(Node.FirstNode, SPTreeNode)
                                    While Not treeNode Is Nothing
                                        bCounter += 1
                                        If _folderNodeCount > 0 Then processUpdater.OnProcessStatusUpdate("Loading '" & treeNode.Url & "'", bCounter / _folderNodeCount * 100)
                                        Me.SubView.AddNode(treeNode)
                                        treeNode = CType(treeNode.NextNode, SPTreeNode)
                                    End While
                                End If

                                ' folderModeonly True makes LoadLibraryContent send
                                ' CollectFilesOnly alone rather than CollectFolderContent, after
                                ' the cached children have been shown.
                                LoadLibraryContent(Node, True)
                            Else

                                Try
                                    ' Without caching the old children are dropped first so the
                                    ' reload does not add them twice.
                                    ClearNodes(Node)
                                    LoadLibraryContent(Node)
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadNodeContent", "Clearing existing nodes", ex.Message)
                                End Try

                            End If
                        ElseIf Me.EnumerationLevel = SPTreeNodeType.Library Then
                            Try
                                ClearNodes(Node)
                                LoadLibraryOnly(Node)
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadNodeContent", "Clearing existing nodes of web / area", ex.Message)
                            End Try
                        Else
                            ' Progress counts direct children only: with 4 of them the updates
                            ' read 25, 50, 75 and 100 percent.
                            _folderNodeCount = Node.GetNodeCount(False)

                            ' populating the node content in the listview
                            If Node.Type <= Me.EnumerationLevel Then
                                Dim treeNode As SPTreeNode = CType(Node.FirstNode, SPTreeNode)
                                While Not treeNode Is Nothing
                                    bCounter += 1
                                    If _folderNodeCount > 0 Then processUpdater.OnProcessStatusUpdate(String.Concat("Loading '", treeNode.Url, "'"), bCounter / _folderNodeCount * 100)
                                    Me.SubView.AddNode(treeNode)
                                    treeNode = CType(treeNode.NextNode, SPTreeNode)
                                End While
                            End If

                        End If

                        ' Reports completion whichever branch ran.
                        processUpdater.OnProcessStatusUpdate("", 100)
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadNodeContent", ex.Message)
                End Try

            End If
        End Sub

        Private Function securitycontext() As String
            Dim credentialSecurityContext As String = "the connected user"
            Dim credential As NetworkCredential = Nothing
            Try
                credential = CType(Me.RequestManager.Credentials, NetworkCredential)
                credentialSecurityContext = Pelvera.Windows.Application.Text.StringFormat.Quotes(credential.Domain & "\" & credential.UserName)
                If String.Compare(credentialSecurityContext, "'\'", True, CultureInfo.InvariantCulture) = 0 Then credentialSecurityContext = "the connected user"
            Catch ex As Exception
                credentialSecurityContext = "the connected user"
            End Try
            Return credentialSecurityContext
        End Function

#End Region

#Region "Method: LoadLibraryOnly()"
        ''' <summary>
        ''' Sends a node to the loader for its type, but only when the type is no deeper than
        ''' EnumerationLevel; types without a case, such as File, load nothing.
        ''' </summary>
        Private Sub LoadLibraryOnly(ByVal libraryNode As SPTreeNode)

            If Not libraryNode Is Nothing Then
                If libraryNode.Type <= Me.EnumerationLevel Then
                    Select Case libraryNode.Type
                        Case SPTreeNodeType.Root
                            LoadRootAreaContent(libraryNode)
                        Case SPTreeNodeType.VirtualServer
                            LoadAllVirtualServers(libraryNode)
                        Case SPTreeNodeType.PortalSite
                            LoadPortalSiteContent(libraryNode)
                        Case SPTreeNodeType.Area
                            LoadAreaContent(libraryNode)
                        Case SPTreeNodeType.Site, SPTreeNodeType.Web
                            LoadSiteContent(libraryNode)
                        Case SPTreeNodeType.Library, SPTreeNodeType.Folder
                            LoadLibraryContent(libraryNode)
                    End Select
                End If
            End If
        End Sub

#End Region

#End Region

#Region "Overridden Methods: OnAfterExpand(), OnAfterSelect(), OnMouseMove(), OnMouseLeave(), OnKeyUp()"

        ''' <summary>
        ''' Setting bSmartRefresh here decides whether the list view follows this expansion: it
        ''' stays on only for the selected node with a list view bound, and that node is left to
        ''' OnAfterSelect. Any other expanded node is enumerated with list view updates off, so only
        ''' the tree fills.
        ''' </summary>
        Protected Overrides Sub OnAfterExpand(ByVal e As System.Windows.Forms.TreeViewEventArgs)
            Try
                ' Load Node content if the node being expanded is the selected node
                Dim node As SPTreeNode = CType(e.Node, SPTreeNode)
                Me.bSmartRefresh = (mbooSmartBinding AndAlso node Is Me.SelectedNode)
                If Not Me.bSmartRefresh Then
                    DoEnumeration(node)
                ElseIf Not mbooSmartBinding Then
                    DoEnumeration(node)
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "OnAfterExpand", ex.Message)
            Finally
                MyBase.OnAfterExpand(e)
            End Try
        End Sub
        '------------------------------------
        Protected Overrides Sub OnAfterSelect(ByVal e As System.Windows.Forms.TreeViewEventArgs)

            ' Restores bSmartRefresh from the binding, undoing what OnAfterExpand may have turned
            ' off, and clears the resume flag. Collapse and Expand actions always enumerate;
            ' Unknown, keyboard and mouse selections only when a list view is bound.
            Dim node As SPTreeNode = CType(e.Node, SPTreeNode)
            Try

                bSmartRefresh = mbooSmartBinding
                mbooResumed = False
                Select Case e.Action
                    Case TreeViewAction.Unknown
                        If IsUpdationEnabled Then DoEnumeration(node)
                    Case TreeViewAction.Collapse, TreeViewAction.Expand
                        DoEnumeration(node)
                    Case TreeViewAction.ByKeyboard
                        If IsUpdationEnabled Then DoEnumeration(node)
                    Case TreeViewAction.ByMouse
                        If IsUpdationEnabled Then
                            ' With HotTracking the clicked node is expanded first; OnAfterExpand
                            ' sees the selected node and skips it, so the node is enumerated once,
                            ' by the next line.
                            If HotTracking And Not node.IsExpanded Then node.Expand()
                            DoEnumeration(node)
                        End If
                End Select
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "OnAfterSelect", ex.Message)
            Finally
                MyBase.OnAfterSelect(e)
            End Try
        End Sub
        '------------------------------------
        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            Try
                ' The tooltip is set only when the node under the pointer has different text, so
                ' SetToolTip is not called on every mouse move.
                Dim nodeUnderMouse As SPTreeNode = CType(MyBase.GetNodeAt(e.X, e.Y), SPTreeNode)
                If Not nodeUnderMouse Is Nothing AndAlso nodeUnderMouse.ToolTipText <> SPTreeViewToolTip.GetToolTip(Me) Then
                    SPTreeViewToolTip.SetToolTip(Me, nodeUnderMouse.ToolTipText)
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "OnMouseMove", ex.Message)
            Finally
                MyBase.OnMouseMove(e)
            End Try
        End Sub
        '------------------------------------
        Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
            Try
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "OnMouseLeave", ex.Message)
            Finally
                MyBase.OnMouseLeave(e)
            End Try
        End Sub
        '------------------------------------
        Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
            Try
                Select Case e.KeyCode
                    Case Keys.F5
                        ' F5 reloads the selected node; with nothing selected Reload does nothing.
                        Reload(CType(SelectedNode, SPTreeNode))
                    Case Else
                        MyBase.OnKeyUp(e)
                End Select
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "OnKeyUp", ex.Message)
            Finally
                MyBase.OnKeyUp(e)
            End Try
        End Sub

#End Region

#Region " Private Methods "

#Region " Lazy Load - DoEnumeration() "

        ''' <summary>
        ''' Decides how a node is loaded. A Search-type first child is a stub: the node is read with
        ''' mbooLoadEventHandler set, which routes ProcessStart to LoadLibraryOnly, and the stub is
        ''' removed once DoRead returns. A node with real children or none is read again only while
        ''' a list view is bound, through LoadNodeContent. Unless resuming, the list view is cleared
        ''' first.
        ''' </summary>
        Private Sub DoEnumeration(ByVal node As SPTreeNode)

            If Not node Is Nothing Then
                If IsUpdationEnabled Then
                    If Not mbooResumed Then Me.SubView.ClearAndLoadDefault()
                End If
                Try
                    Dim child As SPTreeNode = CType(node.FirstNode, SPTreeNode)

                    If Not child Is Nothing Then
                        If child.Type = SPTreeNodeType.Search Then
                            ' Enumerate the node content if required
                            mbooLoadEventHandler = True

                            DoRead(node)
                            ' Remove the stub node before populating the content
                            child.Remove()
                        Else
                            If IsUpdationEnabled Then
                                ' Enumerate the node content even if the stub node has
                                ' already disposed

                                mbooLoadEventHandler = False
                                DoRead(node)

                            End If
                        End If

                    Else
                        If IsUpdationEnabled Then
                            ' Enumerate the node content if stub node has already disposed
                            ' by other function outside this class
                            mbooLoadEventHandler = False
                            DoRead(node)
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "DoEnumeration", ex.Message, node.Url, node.Type)
                Finally
                    Cursor.Current = Cursors.Default
                End Try
            End If
        End Sub

#End Region

#Region "Read"

        '------------------------------------
        Private Sub DoRead(Optional ByVal node As SPTreeNode = Nothing, Optional ByVal processName As String = "")
            ' Runs one load under a fresh ProcessStatusUpdater. The control must be on a form,
            ' which is refreshed and passed to StartProcess. Since processUpdater is declared
            ' WithEvents, assigning it wires ProcessStart and ProcessCancel; it returns to Nothing
            ' after StartProcess, so handlers and callbacks may use it only while the process
            ' runs.
            Dim formControl As Form = Me.FindForm()
            ' Create an instance of the Status update user interface with 
            ' user cancel enabled
            processUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.ReuseExistingThreadAlways)
            formControl.Refresh()
            ' Start the update process for the root node. Passing the form
            ' object just for fit and finishing purposes
            processUpdater.StartProcess(formControl, processName, node)
            ' Set the process status updater to nothing when the read operation complete
            processUpdater = Nothing
        End Sub

#End Region

#End Region

#Region "Private Properties"

        '------------------------------------
        Friend _folderNodeCount As Integer
        '------------------------------------
        Friend _itemsInLoadNode As Integer
        '------------------------------------
        Private ReadOnly Property IsUpdationEnabled() As Boolean
            Get
                ' True only when a list view is attached (mbooSmartBinding) and the current
                ' operation should feed it (bSmartRefresh); OnAfterExpand clears the second flag
                ' for nodes other than the selected one.
                Return (mbooSmartBinding And bSmartRefresh)
            End Get
        End Property

#End Region

#Region "ClassHandlers - Assisting classes performing various activities to support the treeview"

        ''' <summary>
        ''' Receives the subareas collected for one node. Each becomes an Area node with a stub
        ''' child, labelled per ShowByTitle, added under the parent node on the control's thread
        ''' and, when bound, to the list view.
        ''' </summary>
        Private Class AreaCollectHandler
            Implements IAreaCollectRequest
            '----------------------------
            Private mintAreaNodeCount As Integer = 0
            '----------------------------
            Private _node As SPTreeNode
            '----------------------------
            Private Parent As SPTreeView
            '----------------------------
            Private _parentNode As SPTreeNode

            ''' <summary>
            ''' Progress counts on from _itemsInLoadNode at construction: with it at 0 and
            ''' _folderNodeCount at 100, the fifth area reports 5 percent.
            ''' </summary>
            Public Sub New(ByVal parentView As SPTreeView, ByVal parentNode As SPTreeNode)
                Parent = parentView
                _parentNode = parentNode
                ' Take the present item count in parent view's load node as area node absolute count  
                Me.mintAreaNodeCount = Parent._itemsInLoadNode
            End Sub

            ''' <summary>
            ''' Both request properties come from the node being loaded.
            ''' </summary>
            Public ReadOnly Property AreaGuid() As System.Guid Implements IAreaCollectRequest.AreaGuid
                Get
                    Return _parentNode.Guid
                End Get
            End Property

            Public ReadOnly Property Url() As String Implements IAreaCollectRequest.Url
                Get
                    Return _parentNode.Url
                End Get
            End Property


            Public Sub OnCollect(ByVal result As RequestResult) Implements IAreaCollectRequest.OnCollect
                Dim areaResult As AreaRequestResult = CType(result, AreaRequestResult)
                Try
                    mintAreaNodeCount += 1

                    Parent.processUpdater.CanCancel = True
                    Parent.processUpdater.OnProcessStatusUpdate("Loading area '" & areaResult.AreaName & "'", mintAreaNodeCount / Parent._folderNodeCount * 100)


                    ' Set the request result as tooltiptext and title
                    _node = New SPTreeNode(SPTreeNodeType.Area, CStr(IIf(Parent.ShowByTitle, areaResult.AreaName, areaResult.AreaUrl)), areaResult.AreaGuid, areaResult.AreaUrl, "", "/")
                    _node.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))
                    _node.ToolTipText = "URL: " + areaResult.AreaUrl + vbCrLf + _
                                             "Title: " + areaResult.AreaName + vbCrLf + _
                                             "Name: " + areaResult.AreaUrl

                    Parent.Invoke(New AddTreeNodeDelegate(AddressOf _parentNode.Nodes.Add), New Object() {_node})

                    If Parent.IsUpdationEnabled Then
                        Parent.SubView.AddNode(_node)
                    End If
                Catch ex As Exception
                    ' Failures here are shown to the user, not logged.
                    MessageBox.Show(ex.Message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Finally
                    ' Cancellation is checked after every result, so a cancel takes effect between
                    ' areas.
                    If Parent.processUpdater.IsCancelRequested Then Parent.processUpdater.CancelProcess()
                    _node = Nothing
                End Try
            End Sub

        End Class

        ''' <summary>
        ''' Receives the subwebs of one node; each becomes a Web node with a stub child, added to
        ''' the tree on the control's thread and, when bound, to the list view.
        ''' </summary>
        Private Class WebCollectHandler
            Implements IWebCollectRequest
            '----------------------------
            Private mstrWebTitle As String
            '----------------------------
            Private mstrWebUrl As String
            '----------------------------
            Private mstrWebName As String
            '----------------------------
            Private _node As SPTreeNode
            '----------------------------
            Private mintWebNodeCount As Integer = 0
            '----------------------------
            Private Parent As SPTreeView
            '----------------------------
            Private _parentNode As SPTreeNode


            Public Sub New(ByVal parentView As SPTreeView, ByVal parentNode As SPTreeNode)
                Parent = parentView
                _parentNode = parentNode
                ' Take the present item count in parent view's load node as web node absolute count  
                Me.mintWebNodeCount = Parent._itemsInLoadNode
            End Sub

            Public Sub OnCollect(ByVal result As RequestResult) Implements IWebCollectRequest.OnCollect
                Dim webResult As WebRequestResult = CType(result, WebRequestResult)
                Try
                    ' Grab web data
                    mstrWebTitle = webResult.Title
                    mstrWebUrl = webResult.Url
                    ' The name is taken from the title, so node text and tooltip show the title
                    ' whichever way ShowByTitle is set.
                    mstrWebName = mstrWebTitle

                    ' Increment counter
                    mintWebNodeCount += 1

                    Parent.processUpdater.CanCancel = True
                    ' LoadSiteContent sets _itemsInLoadNode to 0 before webs, so with a total of
                    ' 100 the tenth web reports 10 percent.
                    Parent.processUpdater.OnProcessStatusUpdate("Loading site '" & mstrWebUrl & "'", mintWebNodeCount / Parent._folderNodeCount * 100)

                    ' Set the request result as tooltiptext and title
                    _node = New SPTreeNode(SPTreeNodeType.Web, CStr(IIf(Parent.ShowByTitle, mstrWebTitle, mstrWebName)), mstrWebUrl)
                    _node.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))
                    _node.ToolTipText = "URL: " + mstrWebUrl + vbCrLf + _
                                             "Title: " + mstrWebTitle + vbCrLf + _
                                             "Name: " + mstrWebName
                    _node.SetImageInfo(SPTreeNodeType.Web)

                    Parent.Invoke(New AddTreeNodeDelegate(AddressOf _parentNode.Nodes.Add), New Object() {_node})

                    If Parent.IsUpdationEnabled Then
                        Parent.SubView.AddNode(_node)
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Finally
                    ' As in AreaCollectHandler, a cancel is honoured between results.
                    If Parent.processUpdater.IsCancelRequested Then Parent.processUpdater.CancelProcess()
                    _node = Nothing
                End Try
            End Sub

            ReadOnly Property Url() As String Implements IWebCollectRequest.Url
                Get
                    Return _parentNode.Url
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Receives the lists of one web; each becomes a Library node whose ListUrl and tooltip are
        ''' built from the web URL and the list's root folder, and which goes to the tree, the list
        ''' view or both depending on binding and EnumerationLevel.
        ''' </summary>
        Private Class ListCollectHandler
            Implements IListCollectRequest
            Private treeNode As SPTreeNode = Nothing
            Private mstrListName As String
            Private mintListNodeCount As Integer = 0
            Private listGuid As Guid

            Private parent As SPTreeView
            Private _parentNode As SPTreeNode

            Public Sub New(ByVal parentView As SPTreeView, ByVal parentNode As SPTreeNode)
                Me.parent = parentView
                Me._parentNode = parentNode
                ' Take the present item count in parent view's load node as list node absolute count  

                Me.mintListNodeCount = Me.parent._itemsInLoadNode
            End Sub

            Public Sub OnCollect(ByVal result As RequestResult) Implements IListCollectRequest.OnCollect
                Dim listResult As ListRequestResult = CType(result, ListRequestResult)
                Try
                    ' Grab list data

                    mstrListName = listResult.ListName

                    listGuid = listResult.ListGuid

                    '------------------------------------

                    ' Increment counter
                    mintListNodeCount += 1

                    parent.processUpdater.CanCancel = True
                    parent.processUpdater.OnProcessStatusUpdate("Loading list '" & _parentNode.Url & "/" & mstrListName & "'", mintListNodeCount / parent._folderNodeCount * 100)

                    treeNode = Nothing

                    ' Set the request result as tooltiptext and list title

                    If listResult.IsDocumentLibrary Then
                        treeNode = New SPTreeNode(SPTreeNodeType.Library, mstrListName, listGuid, Me.Url, listResult.RootFolderUrl, listResult.WebFullUrl)

                    Else
                        treeNode = New SPTreeNode(SPTreeNodeType.Library, mstrListName, listGuid, Me.Url, listResult.RootFolderUrl, listResult.WebFullUrl)
                        treeNode.ImageIndex = 11
                        treeNode.SelectedImageIndex = 11
                    End If

                    ' Add node to parent node if node variable is not nothing
                    If Not treeNode Is Nothing Then
                        Dim ListUrl As String = String.Empty
                        Dim RootFolder As String = listResult.RootFolderUrl
                        ' When the web URL ends with the list's WebFullUrl, that suffix is cut
                        ' before the server-relative root folder is appended, so it is not
                        ' doubled: "srv/sites/a" with WebFullUrl "/sites/a" and root folder
                        ' "/sites/a/Docs" gives "srv/sites/a/Docs". Otherwise the root folder is
                        ' simply appended.
                        If Me.Url.EndsWith(listResult.WebFullUrl, True, CultureInfo.InvariantCulture) Then
                            ListUrl = Me.Url.Remove(Me.Url.LastIndexOf(listResult.WebFullUrl, StringComparison.InvariantCultureIgnoreCase)) & RootFolder
                        Else
                            ListUrl = Me.Url & RootFolder
                        End If

                        treeNode.SetImageInfo(listResult.ListTemplateID, -1)
                        treeNode.Type = SPTreeNodeType.Library

                        treeNode.ToolTipText = ListUrl ' url

                        treeNode.ListUrl = ListUrl
                        treeNode.ListType = CStr(listResult.ListTemplateID)
                        treeNode.BaseType = CStr(listResult.BaseType)
                        ' A stub is added only when loading goes below libraries, so lists show no
                        ' expand sign otherwise.
                        If Me.parent.EnumerationLevel > SPTreeNodeType.Library Then treeNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))
                        ' With a list view attached, lists enter the tree only when loading goes
                        ' below Library and the list view only when updates are on; at level
                        ' Library they appear only in the list view. Without one they always go to
                        ' the tree.
                        If Me.parent.mbooSmartBinding Then
                            If Me.parent.EnumerationLevel > SPTreeNodeType.Library Then parent.Invoke(New AddTreeNodeDelegate(AddressOf _parentNode.Nodes.Add), New Object() {treeNode})
                            If Me.parent.IsUpdationEnabled Then Me.parent.SubView.AddNode(treeNode)

                        Else
                            parent.Invoke(New AddTreeNodeDelegate(AddressOf _parentNode.Nodes.Add), New Object() {treeNode})
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView.ListHandler", "OnCollect", ex.Message)
                Finally
                    If parent.processUpdater.IsCancelRequested Then parent.processUpdater.CancelProcess()
                    treeNode = Nothing
                End Try
            End Sub

            Public Sub OnInventoryCollectRequest(ByVal result As RequestResult) Implements IListCollectRequest.OnInventoryCollectRequest

            End Sub

            ReadOnly Property Url() As String Implements IListCollectRequest.Url
                Get
                    Return _parentNode.Url
                End Get
            End Property

            ReadOnly Property CollectLibrariesOnly() As Boolean Implements IListCollectRequest.CollectLibrariesOnly
                Get
                    Return Me.parent.LoadLibrariesOnly
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Receives the items of one library or folder. Folders become Folder nodes for the tree
        ''' and, when bound, the list view; files go to the list view when one is attached and to
        ''' the tree otherwise. Column headers are added once, from the first item's metadata.
        ''' </summary>
        Private Class ListItemCollectHandler
            Implements IListItemCollectRequest


            Private parent As SPTreeView
            Private _parentNode As SPTreeNode
            Private colPos As Integer
            ''' <summary>
            ''' OnPrepareCollect does not reset this, so headers are added once per handler even
            ''' when it serves both requests LoadLibraryContent sends.
            ''' </summary>
            Private bFirstLoad As Boolean = True

            Public Sub New(ByVal parentView As SPTreeView, ByVal parentNode As SPTreeNode)
                parent = parentView
                _parentNode = parentNode
                colPos = 0

            End Sub

            ''' <summary>
            ''' Resets the per-request position used for progress and header detection, and shows an
            ''' indeterminate bar until the first item arrives.
            ''' </summary>
            Public Sub OnPrepareCollect() Implements IListItemCollectRequest.OnPrepareCollect
                colPos = 0
                parent.processUpdater.MarqueeStyle = True
                parent.processUpdater.OnProcessStatusUpdate("Collecting items and folders from '" & RelativeUrl & "'", 0)
            End Sub
            Public Sub OnCollect(ByVal result As RequestResult) Implements IListItemCollectRequest.OnCollect

                Dim listItemResult As ListItemRequestResult = CType(result, ListItemRequestResult)

                Dim itemCount As Integer = listItemResult.Count
                Dim dtMetadata As DataTable = listItemResult.MetadataTable
                Dim dtMetadataSchema As DataTable = listItemResult.MetadataSchemaTable
                Try
                    ' Above SharePoint2003 the result's metadata tables are replaced by a one-row
                    ' table filled from the item's FieldValuesAsText for five fixed fields; errors
                    ' here are logged and processing goes on.
                    If parent.RequestManager.VersionFamily > SPVersionFamily.SharePoint2003 Then
                        'ID, Author,Editor, Created ,Modified

                        '*** Static values since sharepoint document library has these column names in all languages
                        Dim fields As Dictionary(Of String, String) = New Dictionary(Of String, String)()
                        fields.Add("ID", "ID")
                        fields.Add("Author", "Created By")
                        fields.Add("Editor", "Modified By")

                        fields.Add("Created", "Created")
                        fields.Add("Modified", "Modified")

                        ' Column order here, not the dictionary's, sets header and value order:
                        ' ID, Author, Created, Modified, Editor, shown as ID, Created By, Created,
                        ' Modified, Modified By; ItemArray follows the same order, so values line
                        ' up under their headers.
                        dtMetadata = New DataTable("Metadata  Properties")
                        dtMetadata.Columns.Add("ID")
                        dtMetadata.Columns.Add("Author")
                        dtMetadata.Columns.Add("Created")
                        dtMetadata.Columns.Add("Modified")
                        dtMetadata.Columns.Add("Editor")

                        dtMetadata.AcceptChanges()

                        dtMetadataSchema = New DataTable("MetadataSchema")
                        dtMetadataSchema.Columns.Add("InternalName")
                        dtMetadataSchema.Columns.Add("DisplayName")
                        dtMetadataSchema.Columns.Add("Type")
                        dtMetadataSchema.Columns.Add("Value")


                        Dim drMetadata As DataRow
                        drMetadata = dtMetadata.NewRow
                        Dim value As String

                        For Each entry As KeyValuePair(Of String, String) In fields
                            Dim drMetadataSchema As DataRow
                            drMetadataSchema = dtMetadataSchema.NewRow
                            value = String.Empty
                            value = listItemResult.ListItem.FieldValuesAsText(entry.Key)
                            drMetadataSchema("InternalName") = entry.Key
                            drMetadataSchema("DisplayName") = entry.Value
                            drMetadataSchema("Value") = value
                            dtMetadataSchema.Rows.Add(drMetadataSchema)

                            drMetadata(entry.Key) = value
                        Next
                        dtMetadataSchema.AcceptChanges()

                        dtMetadata.Rows.Add(drMetadata)
                        dtMetadata.AcceptChanges()
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView-list itemhandler", "OnCollect", ex.Message)
                End Try

                Try
                    ' re-arrange the headers logic to fix the headers not found issue

                    If colPos = 0 Then

                        ' Only the first item of a request leaves marquee mode; headers also need
                        ' updates on and bFirstLoad still set.
                        parent.processUpdater.MarqueeStyle = False

                        If parent.IsUpdationEnabled And bFirstLoad Then
                            bFirstLoad = False

                            For Each col As DataColumn In dtMetadata.Columns
                                Try
                                    ' Single quotes in the column name are doubled so the
                                    ' DataTable.Select filter stays valid; a column without a
                                    ' schema row gets no header.
                                    Dim headers() As DataRow = dtMetadataSchema.Select("InternalName = '" + col.ColumnName.Replace("'", "''") + "'")
                                    If headers.Length > 0 Then
                                        parent.SubView.AddColumn(New SPColumnHeader(CStr(headers(0).Item("DisplayName")), 100, SPFieldType.Text))
                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView.ListItemHandler", "OnCollect", "Adding headers to subview", ex.Message)
                                End Try
                            Next
                        End If

                    End If


                    If listItemResult.IsFolder Then

                        If parent.EnumerationLevel >= SPTreeNodeType.Folder Then
                            ' Set the request result as tooltiptext and folder name
                            Dim treeNode As New SPTreeNode(SPTreeNodeType.Folder, listItemResult.ItemName, Me.ListGuid, Me.Url, listItemResult.ItemUrl, parent.WebFullUrl)

                            ' In a recursive view folders get no stub, matching
                            ' LoadLibraryContent, which refuses Folder nodes while the view is
                            ' recursive.
                            If Not parent.isRecursiveAllView Then treeNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))

                            ' Progress is the item's position in this request: the 25th of 50
                            ' items (colPos 24) reports 48 percent.
                            parent.processUpdater.OnProcessStatusUpdate(String.Concat("Loading items and folders in '", RelativeUrl, "'"), colPos / itemCount * 100)

                            ' Only row 0 of the metadata is shown beside the node.
                            Dim drMetadata As DataRow = dtMetadata.Rows(0)

                            parent.Invoke(New AddTreeNodeDelegate(AddressOf _parentNode.Nodes.Add), New Object() {treeNode})
                            If parent.IsUpdationEnabled Then parent.SubView.AddNode(treeNode, drMetadata.ItemArray)
                        End If
                    Else
                        If parent.EnumerationLevel >= SPTreeNodeType.File Then
                            parent.processUpdater.OnProcessStatusUpdate(String.Concat("Loading items and folders in '", RelativeUrl, "'"), colPos / itemCount * 100)

                            Dim drMetadata As DataRow = dtMetadata.Rows(0)

                            Dim treeNode As SPTreeNode
                            ' For base type 1 the node shows the item's name, for other lists its
                            ' title.
                            If listItemResult.BaseType = 1 Then
                                treeNode = New SPTreeNode(SPTreeNodeType.File, listItemResult.ItemName, ListGuid, Me.Url, listItemResult.ItemUrl, parent.WebFullUrl)
                            Else
                                treeNode = New SPTreeNode(SPTreeNodeType.File, listItemResult.ItemTitle, ListGuid, Me.Url, listItemResult.ItemUrl, parent.WebFullUrl)

                            End If
                            ' With a list view attached files go only there, never into the tree;
                            ' otherwise they become tree nodes.
                            If parent.mbooSmartBinding Then
                                parent.SubView.AddNode(treeNode, drMetadata.ItemArray)
                            Else
                                parent.Invoke(New AddTreeNodeDelegate(AddressOf _parentNode.Nodes.Add), New Object() {treeNode})
                            End If

                        End If
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView.ListItemHandler", "OnCollect", ex.Message)
                Finally
                    ' colPos advances even when the item failed or was filtered out, so progress
                    ' still moves.
                    If parent.processUpdater.IsCancelRequested Then parent.processUpdater.CancelProcess()
                    colPos += 1
                End Try
            End Sub
            Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements IListItemCollectRequest.OnEndCollect

            End Sub
            Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements IListItemCollectRequest.OnNotify

            End Sub
            ReadOnly Property RelativeUrl() As String Implements IListItemCollectRequest.RelativeUrl
                Get
                    Return _parentNode.RelativeUrl
                End Get
            End Property
            ReadOnly Property Url() As String Implements IListItemCollectRequest.Url
                Get
                    Return _parentNode.Url
                End Get
            End Property
            ReadOnly Property ListGuid() As System.Guid Implements IListItemCollectRequest.ListGuid
                Get
                    Return _parentNode.Guid
                End Get
            End Property
            ''' <summary>
            ''' Read at request time, so the view chosen by ListChange handlers applies to the
            ''' request.
            ''' </summary>
            ReadOnly Property ViewGuid() As System.Guid Implements IListItemCollectRequest.ViewGuid
                Get
                    Return parent.currentViewGuid
                End Get
            End Property

            ''' <summary>
            ''' A caller-supplied ViewQuery is used as is, apart from IncludeMandatoryColumns set on
            ''' that same object. Otherwise a default is built with recursion from
            ''' isRecursiveAllView; SharePoint2007 or later sorts by ID ascending when recursive and
            ''' by FileLeafRef descending otherwise, while older or unknown versions sort by ID
            ''' ascending.
            ''' </summary>
            ReadOnly Property ViewQuery() As SPQuery Implements IListItemCollectRequest.ViewQuery
                Get
                    If Not parent.ViewQuery Is Nothing Then
                        Dim customQuery As SPQuery = parent.ViewQuery
                        customQuery.IncludeMandatoryColumns = True
                        Return customQuery
                    Else
                        Dim defaultQuery As New SPQuery
                        defaultQuery.RecursiveScope = parent.isRecursiveAllView
                        defaultQuery.DatesInUTC = False

                        ' Sort files and folders alphabetically using query
                        Try
                            If Not parent._webVersion Is Nothing Then
                                If parent._webVersion.Family >= SPVersionFamily.SharePoint2007 Then
                                    If defaultQuery.RecursiveScope Then
                                        defaultQuery.Query = "<OrderBy Override='True' ><FieldRef Name='ID' Ascending='TRUE' /></OrderBy>"
                                    Else
                                        defaultQuery.Query = "<OrderBy Override='True' ><FieldRef Name='FileLeafRef' Ascending='FALSE' /></OrderBy>"
                                    End If
                                Else
                                    defaultQuery.Query = "<OrderBy><FieldRef Name='ID' Ascending='TRUE' /></OrderBy>"
                                End If
                            Else
                                defaultQuery.Query = "<OrderBy><FieldRef Name='ID' Ascending='TRUE' /></OrderBy>"
                            End If
                        Catch ex As Exception
                            defaultQuery.Query = "<OrderBy><FieldRef Name='ID' Ascending='TRUE' /></OrderBy>"
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemHandler", "ViewQuery", ex.Message, defaultQuery.Query)
                        End Try

                        ' The default query asks for a fixed field set, which includes the five
                        ' fields used for the metadata columns.
                        defaultQuery.ViewFields = "<FieldRef Name='DocIcon'/><FieldRef Name='ID'/><FieldRef Name='Title'/><FieldRef Name='Created'/><FieldRef Name='Modified'/><FieldRef Name='Author'/><FieldRef Name='Editor'/>"
                        defaultQuery.IncludeMandatoryColumns = True
                        Return defaultQuery
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Folders alone are collected when loading stops at Folder.
            ''' </summary>
            ReadOnly Property CollectFolderOnly() As Boolean Implements IListItemCollectRequest.CollectFolderOnly
                Get
                    Return parent.EnumerationLevel = SPTreeNodeType.Folder
                End Get
            End Property
            ReadOnly Property CollectResultType() As RequestResultType Implements IListItemCollectRequest.CollectResultType
                Get
                    Return RequestResultType.DataRow
                End Get
            End Property
            Public Sub OnIgnore(ByVal result As RequestResult) Implements IListItemCollectRequest.OnIgnore

            End Sub
        End Class

        ''' <summary>
        ''' Receives search hits and shows them in the list view. Each hit's ItemType prefix picks
        ''' the node type and, through GetListType, its list template and base type.
        ''' </summary>
        Private Class SearchResultHandler
            Implements Search.ISearchCollectRequest

            Dim _search As Query
            Dim _url As String = String.Empty
            Private parent As SPTreeView
            Dim bFirstload As Boolean = True
            Dim FolderNode As SPTreeNode
            Dim imagePos As Integer = 1
            Private _searchServiceType As Search.SearchServiceType = Search.SearchServiceType.None

            Public Sub New(ByVal ParentView As SPTreeView, ByVal url As String, ByVal searchQuery As Query, ByVal searchServiceType As Search.SearchServiceType)

                _url = url
                _search = searchQuery
                parent = ParentView
                _searchServiceType = searchServiceType
                ' Built inside PerformSearch while a process runs; the status display becomes
                ' determinate and cancellable here.
                parent.processUpdater.MarqueeStyle = False
                parent.processUpdater.CanCancel = True
                FolderNode = New SPTreeNode(SPTreeNodeType.Search, "Search")

            End Sub

            Public Sub OnCollect(ByVal result As RequestResult) Implements Search.ISearchCollectRequest.OnCollect

                Dim searchResult As SearchRequestResult = CType(result, SearchRequestResult)
                Dim intCount As Long = searchResult.ItemCount

                Dim listTemplate As Integer = 100
                Dim listBaseType As Integer = 1
                ' The first hit with a list view bound resets it to three columns: Title, Path and
                ' Modified Date.
                If parent.IsUpdationEnabled And bFirstload Then
                    bFirstload = False
                    parent.SubView.Columns.Clear()
                    parent.SubView.Items.Clear()
                    parent.SubView.AddColumn(New SPColumnHeader("Title", 150, SPFieldType.Text))
                    parent.SubView.AddColumn(New SPColumnHeader("Path", 150, SPFieldType.Text))
                    parent.SubView.AddColumn(New SPColumnHeader("Modified Date", 150, SPFieldType.Text))

                End If
                Dim node As SPTreeNode = Nothing

                Try
                    ' Filter the results by their item type
                    If intCount > 0 Then

                        ' Hits with a zero ItemCount are skipped. Prefix order matters:
                        ' STS_ListItem also starts with STS_List, so the list branch excludes it
                        ' and it falls to the item branch like STS_Document; anything else becomes
                        ' an ExternalFile.
                        If searchResult.ItemType.StartsWith("STS_Site") Then
                            node = New SPTreeNode(SPTreeNodeType.Site, searchResult.Title)
                            node.SetImageInfo(SPTreeNodeType.Site)
                            FolderNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))
                            'Load a place holder node below this node

                        ElseIf searchResult.ItemType.StartsWith("STS_Web") Then
                            node = New SPTreeNode(SPTreeNodeType.Web, searchResult.Title)
                            node.SetImageInfo(SPTreeNodeType.Web)
                            FolderNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))

                        ElseIf searchResult.ItemType.StartsWith("STS_List") And Not searchResult.ItemType.StartsWith("STS_ListItem") Then
                            node = New SPTreeNode(SPTreeNodeType.Library, searchResult.Title)

                            GetListType(searchResult.ItemType, listTemplate, listBaseType)

                            node.ListType = CStr(listTemplate)

                            node.BaseType = CStr(listBaseType)

                            node.SetImageInfo(listTemplate, -1)
                            FolderNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))


                        ElseIf searchResult.ItemType.StartsWith("STS_ListItem") Or searchResult.ItemType.StartsWith("STS_Document") Then
                            node = New SPTreeNode(SPTreeNodeType.File, searchResult.Title)


                            GetListType(searchResult.ItemType, listTemplate, listBaseType)

                            node.ListType = CStr(listTemplate)

                            node.BaseType = CStr(listBaseType)

                            If Not searchResult.ListUrl Is Nothing AndAlso Not String.IsNullOrEmpty(searchResult.ListUrl) Then node.ListUrl = searchResult.ListUrl

                            node.SetImageInfo(SPTreeNodeType.File)

                        Else
                            node = New SPTreeNode(SPTreeNodeType.ExternalFile, searchResult.Title)
                            GetListType(searchResult.ItemType, listTemplate, listBaseType)

                            node.ListType = CStr(listTemplate)

                            node.BaseType = CStr(listBaseType)

                            If Not searchResult.ListUrl Is Nothing AndAlso Not String.IsNullOrEmpty(searchResult.ListUrl) Then node.ListUrl = searchResult.ListUrl

                            node.SetImageInfo(SPTreeNodeType.ExternalFile)


                        End If

                        If Not node Is Nothing Then

                            node.RelativeUrl = ""
                            node.Url = searchResult.Path

                            ' (imagePos / 100) * 100 equals imagePos, so the reported value is one
                            ' more than the number of hits already shown.
                            parent.processUpdater.OnProcessStatusUpdate("Loading search results...", (imagePos / 100) * 100)
                            node.Nodes.Add(1, "loading...")

                            ' Hits reach only the list view, with path and modified date as
                            ' values; without a list view they are not added anywhere.
                            If parent.mbooSmartBinding Then parent.SubView.AddNode(node, New String() {searchResult.Path, searchResult.ModifiedDate})

                            ' Check user cancel while loading search results
                            If parent.processUpdater.IsCancelRequested Then parent.processUpdater.CancelProcess()

                            ' Manually increment
                            imagePos += 1
                        End If

                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPTreeView", "SearchHandler-Oncollect", ex.Message)
                End Try

            End Sub

            ReadOnly Property SearchQuery() As Query Implements ISearchCollectRequest.SearchQuery
                Get
                    Return _search
                End Get
            End Property
            ReadOnly Property SearchServiceType() As Search.SearchServiceType Implements ISearchCollectRequest.SearchServiceType
                Get
                    Return _searchServiceType
                End Get
            End Property


            ReadOnly Property Url() As String Implements ISearchCollectRequest.Url
                Get
                    Return _url
                End Get
            End Property

            ''' <summary>
            ''' Maps the ItemType suffix to a list template and base type, the first match winning;
            ''' an ItemType ending in DocumentLibrary gives base type 1 and template 100. An
            ''' unmatched suffix leaves the caller's defaults of 100 and 1.
            ''' </summary>
            Private Sub GetListType(ByVal itemType As String, ByRef listTemplate As Integer, ByRef listBaseType As Integer)
                If itemType.EndsWith("DocumentLibrary") Then
                    listBaseType = 1
                    listTemplate = 100
                ElseIf itemType.EndsWith("Contacts") Then
                    listBaseType = 0
                    listTemplate = 105
                ElseIf itemType.EndsWith("Announcements") Then
                    listBaseType = 0
                    listTemplate = 104
                ElseIf itemType.EndsWith("Tasks") Then
                    listBaseType = 0
                    listTemplate = 107
                ElseIf itemType.EndsWith("Events") Then
                    listBaseType = 0
                    listTemplate = 106
                ElseIf itemType.EndsWith("WebPageLibrary") Then
                    listBaseType = 1
                    listTemplate = 104
                ElseIf itemType.EndsWith("Links") Then
                    listBaseType = 0
                    listTemplate = 103
                ElseIf itemType.EndsWith("Survey") Then
                    listBaseType = 4
                    listTemplate = 102
                ElseIf itemType.EndsWith("1301") Then
                    listBaseType = 1
                    listTemplate = 100
                ElseIf itemType.EndsWith("432") Then
                    listBaseType = 1
                    listTemplate = 100
                ElseIf itemType.EndsWith("DiscussionBoard") Then
                    listBaseType = 3
                    listTemplate = 108
                ElseIf itemType.EndsWith("PictureLibrary") Then
                    listBaseType = 1
                    listTemplate = 109
                ElseIf itemType.EndsWith("Posts") Then
                    listBaseType = 0
                    listTemplate = 301

                End If
            End Sub
        End Class

#End Region

    End Class


End Namespace
