' A WinForms user control that browses a SharePoint site as a tree of areas, sites, webs,
' libraries and folders, loading each node's children on demand, and lists a library's or folder's
' files on a second tab. Expanding, selecting, refreshing and switching tabs each start a
' thread-pool task that calls one of the Load*Node methods. Those methods dispatch a collect
' request through RequestManager with one of the nested callback classes. The callbacks turn
' results into ItemKey nodes and progress updates and marshal them to the UI thread with Invoke or
' BeginInvoke. Tree loads and file loads each have their own CancellationTokenSource, and file
' paging shares PositionHistory, CurrentPosition, PageIndex and LastRelativeUrl between the
' control and ListItemCollectCallback.
Imports System.Threading
Imports System.Xml
Imports App.Lists
Imports App.SharePointSync
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement
''' <summary>
''' Loading state lives per instance, and both the UI thread and worker tasks read and write it, for
''' example PageIndex and _isListLoading.
''' </summary>
Public Class SiteExplorerControl

    ''' <summary>
    ''' Holds the Files tab page taken at construction, so AfterSelect can reinsert it after
    ''' removing it for nodes that are neither libraries nor folders.
    ''' </summary>
    Private _treeNodeCloned As TabPage = Nothing
    Private _showExplorerOnly As Boolean = False
    Private _oServerRequestManager As SharePointConnection
    Private _SiteUrl As String
    ''' <summary>
    ''' Position sent with the next paged request through ListItemCollectCallback.Position; Nothing
    ''' requests the first page.
    ''' </summary>
    Private _currentPosition As Microsoft.SharePoint.Client.ListItemCollectionPosition
    ''' <summary>
    ''' Paging history: index 0 is Nothing, standing for the first page, and SetPosition appends
    ''' each new server position after it, so entry PageIndex+1 is the position of the next page.
    ''' </summary>
    Private _positionHistory As List(Of Microsoft.SharePoint.Client.ListItemCollectionPosition) = New List(Of Microsoft.SharePoint.Client.ListItemCollectionPosition)
    Private _searchText As String = String.Empty
    ''' <summary>
    ''' Zero-based index of the page currently shown for the library whose relative URL is in
    ''' _lastRelativeUrl.
    ''' </summary>
    Private _pageIndex As Integer = 0
    ''' <summary>
    ''' Relative URL of the last library or folder paged; a ListItemCollectCallback built for a
    ''' different URL (compared case-insensitively) resets the paging state.
    ''' </summary>
    Private _lastRelativeUrl As String = String.Empty
    Private _expandOnSelect As Boolean = True
    Private _keepSelection As Boolean = False
    Private _defaultTitle As String = "Entire Site"
    ''' <summary>
    ''' Last node read or assigned through SelectedNode; RefreshSelectedNode reloads whatever this
    ''' field holds.
    ''' </summary>
    Private _selectedNode As ItemKey
    Private _Caption As String = String.Empty
    ''' <summary>
    ''' Passed to each ListItemCollectCallback, where its integer value decides whether ViewQuery
    ''' adds the FileLeafRef ordering.
    ''' </summary>
    Private _versionFamily As SPVersionFamily = SPVersionFamily.SharePoint2013
    ''' <summary>
    ''' Tree loads and file loads get separate sources, and each is replaced when a load of its kind
    ''' starts, so Cancel reaches only the most recently started load of that kind.
    ''' </summary>
    Private _treeCancellation As CancellationTokenSource = New CancellationTokenSource
    Private _listCancellation As CancellationTokenSource = New CancellationTokenSource
    ''' <summary>
    ''' Set inside the file-loading task and cleared on the UI thread when ListItemCollectCallback
    ''' ends a files-only collect; while it is set, selecting the Files tab does not start another
    ''' load.
    ''' </summary>
    Private _isListLoading As Boolean = False
    ''' <summary>
    ''' Node whose files the list view currently holds; MainTabControl_SelectedIndexChanged compares
    ''' its jtp with the selection to skip reloading the same node.
    ''' </summary>
    Private _listNode As ItemKey
    ''' <summary>
    ''' While this is set, _searchStartIndex goes back to 0 on each tree selection and each Search
    ''' button reload, so Enter searches start again from the first item.
    ''' </summary>
    Private _resetSearchIndex As Boolean = True
    Private _searchStartIndex As Integer = 0

    ''' <summary>
    ''' Captures tab 1 before anything can remove it and seeds PositionHistory with the first-page
    ''' Nothing entry that paging indexes rely on; the search box starts with placeholder text that
    ''' SearchTextBox_Enter clears.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        _treeNodeCloned = MainTabControl.TabPages(1)
        _positionHistory.Add(Nothing)
        SearchTextBox.ForeColor = Color.LightGray
        SearchTextBox.Text = "Search"
    End Sub

    ''' <summary>
    ''' Setting True removes the Files tab at index 1; setting False does not restore it, and
    ''' AfterSelect reinserts the tab only while this is False.
    ''' </summary>
    Public Property IsListTabHidden As Boolean
        Get
            Return _showExplorerOnly
        End Get
        Set(value As Boolean)
            _showExplorerOnly = value
            If _showExplorerOnly Then MainTabControl.TabPages.RemoveAt(1)
        End Set
    End Property

    ''' <summary>
    ''' Index 1 exists only while the Files tab is present, so this is False whenever the tab has
    ''' been removed.
    ''' </summary>
    Public ReadOnly Property IsListTabSelected As Boolean
        Get
            Return MainTabControl.SelectedIndex = 1
        End Get
    End Property

    Public ReadOnly Property SelectedListItems As System.Windows.Forms.ListView.SelectedListViewItemCollection
        Get
            Return ItemListView.SelectedItems
        End Get
    End Property

    ''' <summary>
    ''' Callbacks check the token before adding nodes or updating progress, so cancelling stops
    ''' further UI changes from the current tree load.
    ''' </summary>
    Public Sub CancelTreeLoad()
        If Not _treeCancellation Is Nothing Then
            _treeCancellation.Cancel()
        End If
    End Sub

    Public Sub CancelListLoad()
        If Not _listCancellation Is Nothing Then
            _listCancellation.Cancel()
        End If
    End Sub

    ''' <summary>
    ''' Shows the title and path and locks the path box, then builds the tree through LoadSiteTree,
    ''' either on the caller's thread when loadNow is True or on a thread-pool task that is not
    ''' awaited, so the method returns before loading finishes.
    ''' </summary>
    Public Sub BeginLoading(loadNow As Boolean)
        TitleLabel.Text = TitleText
        PathTextBox.Text = PathText
        PathTextBox.Enabled = False

        If loadNow Then
            LoadSiteTree()
        Else
            Dim loadTask As System.Threading.Tasks.Task = System.Threading.Tasks.Task.Factory.StartNew(Sub() LoadSiteTree())
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from an existing node: tNode and its immediate children are copied into
    ''' new ItemKey instances, because a TreeNode can belong to only one TreeView; deeper
    ''' descendants and Tag are not copied.
    ''' </summary>
    Public Sub DisplayNodeTree(tNode As ItemKey)
        TitleLabel.Text = TitleText
        PathTextBox.Text = PathText

        ExplorerTreeView.Nodes.Clear()

        ' add root
        Dim sptRoot As New ItemKey(tNode.NodeKind, tNode.Text, tNode.jtp, tNode.t8m7L)
        sptRoot.FileTag = tNode.FileTag
        sptRoot.IconIndex = tNode.IconIndex
        sptRoot.BaseTypeText = tNode.BaseTypeText
        sptRoot.jtt = tNode.jtt
        sptRoot.ListCount = tNode.ListCount
        sptRoot.jtu = tNode.jtu
        ExplorerTreeView.Nodes.Add(sptRoot)

        For Each node As ItemKey In tNode.Nodes
            Dim newNode As New ItemKey(node.NodeKind, node.Text, node.jtp, node.t8m7L)
            newNode.FileTag = node.FileTag
            newNode.IconIndex = node.IconIndex
            newNode.BaseTypeText = node.BaseTypeText
            newNode.jtt = node.jtt
            newNode.ListCount = node.ListCount
            newNode.jtu = node.jtu
            sptRoot.Nodes.Add(newNode)
        Next

        ' Shows the tree instead of the info panel and collapses the status panel to zero height,
        ' the same state a finished collect leaves.
        ExplorerTreeView.Visible = True
        InfoPanel.Visible = False
        TreeStatusPanel.Height = 0

        ' Expanding raises AfterExpand, which loads only if the root then has exactly one
        ' descendant; selecting raises AfterSelect, which shows or hides the Files tab for the
        ' node's kind.
        sptRoot.Expand()
        ExplorerTreeView.SelectedNode = sptRoot
    End Sub

    ''' <summary>
    ''' Must be set before any load, because each Collect and Load method dispatches its request
    ''' through this connection.
    ''' </summary>
    Public Property RequestManager As SharePointConnection
        Get
            Return _oServerRequestManager
        End Get
        Set(value As SharePointConnection)
            _oServerRequestManager = value
        End Set
    End Property

    ''' <summary>
    ''' PathText and TitleText only store values; they reach PathTextBox and TitleLabel in the Load
    ''' handler, BeginLoading and DisplayNodeTree.
    ''' </summary>
    Public Property PathText As String
        Get
            Return _SiteUrl
        End Get
        Set(value As String)
            _SiteUrl = value
        End Set
    End Property

    Public Property ExpandOnSelect As Boolean
        Get
            Return _expandOnSelect
        End Get
        Set(value As Boolean)
            _expandOnSelect = value
        End Set
    End Property

    Public Property KeepSelection As Boolean
        Get
            Return _keepSelection
        End Get
        Set(value As Boolean)
            _keepSelection = value
        End Set
    End Property

    ''' <summary>
    ''' The getter copies the tree's current selection into _selectedNode on every read, so a value
    ''' set here lasts only until the next read; RefreshSelectedNode uses the field directly.
    ''' </summary>
    Public Property SelectedNode As ItemKey
        Get
            _selectedNode = CType(ExplorerTreeView.SelectedNode, ItemKey)
            Return _selectedNode
        End Get
        Set(value As ItemKey)
            _selectedNode = value
        End Set
    End Property

    Public ReadOnly Property TopNode As ItemKey
        Get
            Return CType(ExplorerTreeView.TopNode, ItemKey)
        End Get
    End Property

    Public ReadOnly Property TreeControl As TreeView
        Get
            Return ExplorerTreeView
        End Get
    End Property

    Public Property CurrentPosition As Microsoft.SharePoint.Client.ListItemCollectionPosition
        Get
            Return _currentPosition
        End Get
        Set(value As Microsoft.SharePoint.Client.ListItemCollectionPosition)
            _currentPosition = value
        End Set
    End Property

    ''' <summary>
    ''' ListItemCollectCallback reads and extends this same list instance, and the paging code
    ''' expects index 0 to be Nothing, so a replacement list must start that way.
    ''' </summary>
    Public Property PositionHistory As List(Of Microsoft.SharePoint.Client.ListItemCollectionPosition)
        Get
            Return _positionHistory
        End Get
        Set(value As List(Of Microsoft.SharePoint.Client.ListItemCollectionPosition))
            _positionHistory = value
        End Set
    End Property

    Public Property SearchText As String
        Get
            Return _searchText
        End Get
        Set(value As String)
            _searchText = value
        End Set
    End Property

    Public Property PageIndex As Integer
        Get
            Return _pageIndex
        End Get
        Set(value As Integer)
            _pageIndex = value
        End Set
    End Property

    Public Property LastRelativeUrl As String
        Get
            Return _lastRelativeUrl
        End Get
        Set(value As String)
            _lastRelativeUrl = value
        End Set
    End Property

    Public Property DefaultTitle As String
        Get
            Return _defaultTitle
        End Get
        Set(value As String)
            _defaultTitle = value
        End Set
    End Property

    Public Property TitleText As String
        Get
            Return _Caption
        End Get
        Set(value As String)
            _Caption = value
        End Set
    End Property

    ''' <summary>
    ''' AreaCollectCallback reads the area GUID and URL from tNode and adds each result under it;
    ''' the request type goes into TreeCancelLink.Tag so the cancel link can pass it to
    ''' RequestManager.StartCollection.
    ''' </summary>
    Private Sub CollectSubAreas(tNode As ItemKey, cancelToken As CancellationToken)
        Dim areaHandler As AreaCollectCallback = New AreaCollectCallback(ExplorerTreeView, tNode, cancelToken)
        TreeCancelLink.Tag = RequestType.CollectSubArea
        RequestManager.DispatchCollectRequest(RequestType.CollectSubArea, areaHandler, False, "")
    End Sub

    ''' <summary>
    ''' WebCollectCallback adds each sub-web under tNode and drives the tree progress bar;
    ''' SharePointException and other failures are logged, not rethrown, so the calling load
    ''' continues to its Finally block.
    ''' </summary>
    Private Sub CollectSubWebs(tNode As ItemKey, web As SharePointWeb, cancelToken As CancellationToken)
        Dim webHandler As WebCollectCallback = Nothing

        Try
            webHandler = New WebCollectCallback(ExplorerTreeView, tNode, Me, cancelToken)
            TreeCancelLink.Tag = RequestType.CollectSubWeb
            RequestManager.DispatchCollectRequest(RequestType.CollectSubWeb, webHandler, False, "")
        Catch spe As SharePointException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ExplorerTree", "CollectSubWebs", spe.Message, spe.InnerException.Message)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ExplorerTree", "CollectSubWebs", ex.Message)
        Finally
            webHandler = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as CollectSubWebs, for lists: the callback also receives web and stores the
    ''' announced list total on tNode, and failures are logged under the
    ''' CollectChildrenListsWithXmlResult tag.
    ''' </summary>
    Private Sub CollectLists(tNode As ItemKey, web As SharePointWeb, cancelToken As CancellationToken)
        Dim listHandler As ListCollectCallback = Nothing
        Try
            listHandler = New ListCollectCallback(ExplorerTreeView, tNode, Me, cancelToken, web)
            TreeCancelLink.Tag = RequestType.CollectListWithXmlResult
            RequestManager.DispatchCollectRequest(RequestType.CollectListWithXmlResult, listHandler, False, "")
        Catch spe As SharePointException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ExplorerTree", "CollectChildrenListsWithXmlResult", spe.Message, spe.InnerException.Message)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ExplorerTree", "CollectChildrenListsWithXmlResult", ex.Message)
        Finally
            listHandler = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reloads an Area node: shows the marquee status and clears the old children, connects to the
    ''' area's URL, then requests sub-areas and after them lists under the same node. Nothing and
    ''' nodes of other kinds are ignored.
    ''' </summary>
    Private Sub LoadAreaNode(tNode As ItemKey, cancelToken As CancellationToken)
        If tNode IsNot Nothing AndAlso tNode.NodeKind = SPTreeNodeType.Area Then
            Dim web As SharePointWeb = Nothing
            Try
                ' This runs on a worker task, so UI changes go through BeginInvoke once the handle
                ' exists; before that they are made directly on the current thread.
                If Me.IsHandleCreated Then
                    Me.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                                TreeStatusPanel.Height = 30
                                                                TreeProgressBar.Style = ProgressBarStyle.Marquee
                                                                TreeStatusLabel.Text = "Loading..."
                                                                tNode.Nodes.Clear()
                                                            End Sub))
                Else
                    TreeStatusPanel.Height = 30
                    TreeProgressBar.Style = ProgressBarStyle.Marquee
                    TreeStatusLabel.Text = "Loading..."
                    tNode.Nodes.Clear()
                End If

                ' Areas connect through LegacyCollector whatever SharePointVersion is, unlike
                ' LoadWebNode.
                web = RequestManager.LegacyCollector.ConnectWeb(tNode.NodeUrl, Nothing, False)
                CollectSubAreas(tNode, cancelToken)
                CollectLists(tNode, web, cancelToken)
            Catch ee As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ExplorerTree", "LoadListsForAreaNode", ee.Message)
            Finally
                ' The connected web is reset even when connecting or collecting threw.
                If Not web Is Nothing Then
                    web.Reset()
                    web = Nothing
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads a Site or Web node by requesting its lists and then its sub-webs. A SharePointWeb
    ''' cached in Tag is reused; otherwise the version decides the collector, for example a
    ''' SharePointVersion with integer value 0 or 1 uses LegacyCollector and 2 or more uses
    ''' ModernCollector.
    ''' </summary>
    Private Sub LoadWebNode(tNode As ItemKey, cancelToken As CancellationToken)
        If tNode IsNot Nothing AndAlso (tNode.NodeKind = SPTreeNodeType.Site Or tNode.NodeKind = SPTreeNodeType.Web) Then
            Dim web As SharePointWeb = CType(IIf(tNode.Tag Is Nothing, Nothing, CType(tNode.Tag, SharePointWeb)), SharePointWeb)
            Try
                ' Unlike LoadAreaNode, nothing in the UI changes here when the handle does not
                ' exist yet.
                If Me.IsHandleCreated Then
                    Me.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                                TreeStatusPanel.Height = 30
                                                                TreeProgressBar.Style = ProgressBarStyle.Marquee
                                                                TreeStatusLabel.Text = "Loading..."
                                                                tNode.Nodes.Clear()
                                                            End Sub))
                End If

                If web Is Nothing Then
                    If CInt(RequestManager.SharePointVersion) <= 1 Then
                        web = RequestManager.LegacyCollector.ConnectWeb(tNode.NodeUrl, Nothing, False)
                    Else
                        web = RequestManager.ModernCollector.ConnectWeb(tNode.NodeUrl, Nothing)
                    End If
                End If

                If web IsNot Nothing Then
                    CollectLists(tNode, web, cancelToken)
                    CollectSubWebs(tNode, web, cancelToken)
                End If
            Catch ee As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ExplorerTree", "LoadListsForWebNode", ee.Message)
            Finally
                ' Reset runs whether the web came from Tag or from a new connection.
                If web IsNot Nothing Then
                    web.Reset()
                    web = Nothing
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads a Library, Folder or DownArrow node in one of two modes: with collectFilesOnly the
    ''' files go to the Files tab's list view, otherwise the folder content is paged into the tree.
    ''' With keepNodes only the last child is removed, which after a paged load is the down-arrow
    ''' node, so children [A, B, arrow] become [A, B] and the next page is appended; without it
    ''' every child is cleared first.
    ''' </summary>
    Private Sub LoadLibraryNode(tNode As ItemKey, keepNodes As Boolean, cancelToken As CancellationToken, Optional collectFilesOnly As Boolean = False)
        If tNode IsNot Nothing AndAlso (tNode.NodeKind = SPTreeNodeType.Library Or tNode.NodeKind = SPTreeNodeType.Folder Or tNode.NodeKind = SPTreeNodeType.DownArrow) Then
            Try
                If Me.IsHandleCreated Then
                    Me.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                                If collectFilesOnly Then
                                                                    ItemListView.Items.Clear()
                                                                    ListStatusPanel.Height = 30
                                                                    ListProgressBar.Style = ProgressBarStyle.Marquee
                                                                    ListStatusLabel.Text = "Loading files..."
                                                                Else
                                                                    TreeStatusPanel.Height = 30
                                                                    TreeProgressBar.Style = ProgressBarStyle.Marquee
                                                                    TreeStatusLabel.Text = "Loading..."
                                                                    If Not keepNodes Then
                                                                        tNode.Nodes.Clear()
                                                                    Else
                                                                        tNode.Nodes(tNode.Nodes.Count - 1).Remove()
                                                                    End If
                                                                End If
                                                            End Sub))
                End If

                ' The callback's constructor resets PositionHistory, CurrentPosition and PageIndex
                ' when this node's relative URL differs from LastRelativeUrl, so switching to
                ' another library starts at its first page.
                Dim itemHandler As ListItemCollectCallback = New ListItemCollectCallback(Me, ExplorerTreeView, tNode, ItemListView, keepNodes, cancelToken, _versionFamily, collectFilesOnly)

                ' Files-only mode also puts the node's text in the Files tab caption and shows the
                ' item count label that OnEndCollect fills in.
                If collectFilesOnly Then
                    If Me.IsHandleCreated Then
                        Me.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                                    MainTabControl.TabPages(1).Text = "Files (" & tNode.Text & ")"
                                                                    ItemsLabel.Visible = True
                                                                End Sub))
                    End If

                    TreeCancelLink.Tag = RequestType.CollectFilesOnly
                    RequestManager.DispatchCollectRequest(RequestType.CollectFilesPaging, itemHandler, True, "")
                Else
                    TreeCancelLink.Tag = RequestType.CollectFoldersPaging
                    RequestManager.DispatchCollectRequest(RequestType.CollectFolderContentPaging, itemHandler, True, "")
                End If
            Catch ee As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ExplorerTree", "LoadListsForLibraryNode", ee.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each expansion starts a new tree token and a thread-pool task. A node is loaded only when
    ''' GetNodeCount(True) is 1, meaning its whole subtree is the single "Loading..." placeholder
    ''' the area and web callbacks add to new nodes: a fresh web loads on first expansion, but once
    ''' filled it has several descendants and re-expanding does nothing. A node with no children at
    ''' all is not loaded here.
    ''' </summary>
    Private Sub ExplorerTreeView_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles ExplorerTreeView.AfterExpand
        Dim expandedNode As ItemKey = CType(e.Node, ItemKey)

        ' Replacing the source does not cancel a load that is already running; of the methods that
        ' replace it, only RefreshSelectedNode cancels first.
        _treeCancellation = New CancellationTokenSource()
        Dim cancelToken As CancellationToken = _treeCancellation.Token

        Dim expandTask As System.Threading.Tasks.Task = System.Threading.Tasks.Task.Factory.StartNew(
            Sub()
                Select Case expandedNode.NodeKind
                    Case SPTreeNodeType.Area
                        If expandedNode.GetNodeCount(True) = 1 Then 'Only load children for the first time
                            LoadAreaNode(expandedNode, cancelToken)
                        End If
                    Case SPTreeNodeType.Web
                        If expandedNode.GetNodeCount(True) = 1 Then
                            LoadWebNode(expandedNode, cancelToken)
                        End If
                    Case SPTreeNodeType.Site
                        If expandedNode.GetNodeCount(True) = 1 Then
                            LoadWebNode(expandedNode, cancelToken)
                        End If
                    Case SPTreeNodeType.Library
                        If expandedNode.GetNodeCount(True) = 1 Then
                            LoadLibraryNode(expandedNode, False, cancelToken, False)
                        End If
                    Case SPTreeNodeType.Folder
                        If expandedNode.GetNodeCount(True) = 1 Then
                            LoadLibraryNode(expandedNode, False, cancelToken, False)
                        End If
                End Select
            End Sub,
            cancelToken)
    End Sub

    Private Sub SiteExplorerControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        TitleLabel.Text = TitleText
        PathTextBox.Text = PathText
    End Sub

    ''' <summary>
    ''' Records the selection, restarts the search position, shows the Files tab only for Library
    ''' and Folder nodes unless the tab is hidden, and handles paging arrow nodes on a worker task.
    ''' </summary>
    Private Sub ExplorerTreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles ExplorerTreeView.AfterSelect
        Dim node As ItemKey = CType(e.Node, ItemKey)
        SelectedNode = node

        If _resetSearchIndex Then _searchStartIndex = 0

        '# Make sure the files tab is only shown for library and folder nodes
        '#
        '# If the control is configured to hide the files tab then do not show it
        '#
        If Not IsListTabHidden Then

            ' The tab count doubles as state: one page means the Files tab is currently removed,
            ' two means it is present.
            If node IsNot Nothing AndAlso (node.NodeKind = SPTreeNodeType.Library Or node.NodeKind = SPTreeNodeType.Folder) Then
                If MainTabControl.TabPages.Count = 1 Then
                    MainTabControl.TabPages.Insert(1, _treeNodeCloned)
                End If
            Else

                If MainTabControl.TabPages.Count = 2 Then
                    MainTabControl.TabPages.RemoveAt(1)
                End If
            End If

        End If

        ' New token for a possible arrow load; the previous tree load keeps running.
        _treeCancellation = New CancellationTokenSource
        Dim cancelToken As CancellationToken = _treeCancellation.Token

        ' Only UpArrow and DownArrow nodes start a load here; other kinds load on expansion or
        ' refresh.
        Dim selectTask As System.Threading.Tasks.Task = System.Threading.Tasks.Task.Factory.StartNew(
            Sub()
                Select Case node.NodeKind
                    Case SPTreeNodeType.UpArrow
                        ' UpArrow reloads the parent library at the unchanged CurrentPosition,
                        ' keeping all of its children except the last.
                        LoadLibraryNode(CType(node.Parent, ItemKey), True, cancelToken, False)

                    Case SPTreeNodeType.DownArrow
                        '# Get the current page and move to next page
                        CurrentPosition = PositionHistory(PageIndex + 1)
                        LoadLibraryNode(CType(node.Parent, ItemKey), True, cancelToken, False)

                        PageIndex = PageIndex + 1
                End Select
            End Sub,
            cancelToken)
    End Sub

    ''' <summary>
    ''' The Tag holds the RequestType of the last dispatched tree request, which goes to
    ''' RequestManager.StartCollection before the current tree token is cancelled.
    ''' </summary>
    Private Sub TreeCancelLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles TreeCancelLink.LinkClicked
        If TreeCancelLink.Tag IsNot Nothing Then
            RequestManager.StartCollection(CType(TreeCancelLink.Tag, RequestType))
        End If

        _treeCancellation.Cancel()
    End Sub

    ''' <summary>
    ''' Same steps as the tree cancel link, for callers outside the control.
    ''' </summary>
    Public Sub CancelCurrentRequest()
        If TreeCancelLink.Tag IsNot Nothing Then
            RequestManager.StartCollection(CType(TreeCancelLink.Tag, RequestType))
        End If

        _treeCancellation.Cancel()
    End Sub

    ''' <summary>
    ''' List-side counterpart of CancelCurrentRequest, using ListCancelLink.Tag and the file-load
    ''' token.
    ''' </summary>
    Public Sub CancelListRequest()
        If ListCancelLink.Tag IsNot Nothing Then
            RequestManager.StartCollection(CType(ListCancelLink.Tag, RequestType))
        End If

        _listCancellation.Cancel()
    End Sub

    Private Sub ExplorerTreeView_KeyUp(sender As Object, e As KeyEventArgs) Handles ExplorerTreeView.KeyUp
        If (e.KeyCode = Keys.F5) Then
            RefreshSelectedNode()
        End If
    End Sub

    ''' <summary>
    ''' Cancels the running tree load and clears the node's children, then reloads by node kind on a
    ''' new task. There is no placeholder check here as in AfterExpand, so the node is reloaded
    ''' every time. Exceptions from the cancel or clear, such as when no node has been recorded yet,
    ''' are caught and ignored.
    ''' </summary>
    Private Sub RefreshSelectedNode()
        If _treeCancellation IsNot Nothing Then
            Try
                _treeCancellation.Cancel()
                _selectedNode.Nodes.Clear()
            Catch ee As Exception

            End Try
        End If

        _treeCancellation = New CancellationTokenSource
        Dim cancelToken As CancellationToken = _treeCancellation.Token
        Dim refreshTask As System.Threading.Tasks.Task = System.Threading.Tasks.Task.Factory.StartNew(
            Sub()
                Select Case _selectedNode.NodeKind
                    Case SPTreeNodeType.Area
                        LoadAreaNode(_selectedNode, cancelToken)
                    Case SPTreeNodeType.Web
                        LoadWebNode(_selectedNode, cancelToken)
                    Case SPTreeNodeType.Site
                        LoadWebNode(_selectedNode, cancelToken)
                    Case SPTreeNodeType.Library
                        LoadLibraryNode(_selectedNode, False, cancelToken, False)
                    Case SPTreeNodeType.Folder
                        LoadLibraryNode(_selectedNode, False, cancelToken, False)
                End Select
            End Sub,
            cancelToken)
    End Sub

    ''' <summary>
    ''' Replaces the whole tree with a single Site node for siteUrl and selects it, locking the path
    ''' box and hiding the refresh button.
    ''' </summary>
    Public Sub SetRootSite(siteTitle As String, siteUrl As String)
        ExplorerTreeView.Nodes.Clear()
        Dim tNode As ItemKey = New ItemKey(SPTreeNodeType.Site, siteTitle, siteUrl, CType(Nothing, List(Of String)))
        PathTextBox.Text = siteUrl
        PathTextBox.Enabled = False
        RefreshButton.Visible = False
        ExplorerTreeView.Nodes.Add(tNode)
        ExplorerTreeView.Visible = True
        InfoPanel.Visible = False

        ExplorerTreeView.SelectedNode = ExplorerTreeView.Nodes(0)
    End Sub

    ''' <summary>
    ''' Whenever the tree has any node the root becomes the target, whatever is selected; with an
    ''' empty tree the last recorded node is refreshed.
    ''' </summary>
    Private Sub RefreshButton_Click(sender As Object, e As EventArgs) Handles RefreshButton.Click
        '# if not selected refresh the root node
        If ExplorerTreeView.Nodes.Count > 0 Then
            SelectedNode = CType(ExplorerTreeView.Nodes(0), ItemKey)
        End If
        RefreshSelectedNode()
    End Sub

    ''' <summary>
    ''' Choosing the Files tab starts a files-only load unless one is running or the list already
    ''' holds the selected node's files, matched by a case-insensitive comparison of jtp.
    ''' _isListLoading and _listNode are set inside the task, not before it is queued.
    ''' </summary>
    Private Sub MainTabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MainTabControl.SelectedIndexChanged
        If MainTabControl.SelectedIndex = 1 AndAlso Not _isListLoading Then

            _listCancellation = New CancellationTokenSource
            Dim cancelToken As CancellationToken = _listCancellation.Token

            ' When the list already shows this node, only the search button is re-enabled and
            ' nothing is reloaded.
            If _listNode IsNot Nothing AndAlso String.Equals(_listNode.jtp, CType(ExplorerTreeView.SelectedNode, ItemKey).jtp, StringComparison.InvariantCultureIgnoreCase) Then
                SearchButton.Enabled = True
            Else
                SearchButton.Enabled = False

                Dim loadTask As System.Threading.Tasks.Task = System.Threading.Tasks.Task.Factory.StartNew(
                    Sub()
                        _isListLoading = True
                        _listNode = CType(ExplorerTreeView.SelectedNode, ItemKey)

                        Me.LoadLibraryNode(CType(ExplorerTreeView.SelectedNode, ItemKey), False, cancelToken, True)
                    End Sub, cancelToken)
            End If

        ElseIf MainTabControl.SelectedIndex = 1 AndAlso _resetSearchIndex Then

            ' Reached when the Files tab is chosen while a file load is still running; it shows
            ' the loading status again.
            If Me.IsHandleCreated Then
                Me.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                            ListStatusPanel.Height = 30
                                                            ListProgressBar.Style = ProgressBarStyle.Marquee
                                                            ListStatusLabel.Text = "Loading..."
                                                        End Sub))
            Else
                TreeStatusPanel.Height = 30
                TreeProgressBar.Style = ProgressBarStyle.Marquee

                TreeStatusLabel.Text = "Loading..."

            End If
        End If

    End Sub

    ''' <summary>
    ''' Puts the placeholder back when the box is left empty; SearchTextBox_Enter clears it only
    ''' when the text is exactly "Search".
    ''' </summary>
    Private Sub SearchTextBox_Leave(sender As Object, e As EventArgs) Handles SearchTextBox.Leave
        If SearchTextBox.Text = "" Then
            SearchTextBox.Text = "Search"
            SearchTextBox.ForeColor = Color.Gray
        End If
    End Sub

    Private Sub SearchTextBox_Enter(sender As Object, e As EventArgs) Handles SearchTextBox.Enter
        If SearchTextBox.Text = "Search" Then
            SearchTextBox.Text = ""
            SearchTextBox.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Enter finds the next item whose text or subitem text begins with the typed text, starting at
    ''' _searchStartIndex, then selects it and scrolls to it. The start moves just past the match
    ''' and wraps: with 10 items a match at index 4 sets it to 5, and a match at index 9 sets it to
    ''' 0. Nothing happens when the list is empty or nothing matches.
    ''' </summary>
    Private Sub SearchTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles SearchTextBox.KeyDown
        If e.KeyCode = Keys.Enter AndAlso ItemListView.Items.Count > 0 Then
            Dim item As System.Windows.Forms.ListViewItem = ItemListView.FindItemWithText(DirectCast(sender, TextBox).Text, True, _searchStartIndex)

            If item IsNot Nothing Then
                _searchStartIndex = If(item.Index + 1 < ItemListView.Items.Count, item.Index + 1, 0)
                ItemListView.Focus()
                item.Selected = True
                ItemListView.Items(item.Index).Selected = True
                item.EnsureVisible()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the selected node's files in files-only mode; the button stays disabled until the
    ''' callback's OnEndCollect enables it again.
    ''' </summary>
    Private Sub SearchButton_Click(sender As Object, e As EventArgs) Handles SearchButton.Click
        SearchButton.Enabled = False

        _listCancellation = New CancellationTokenSource
        Dim cancelToken As CancellationToken = _listCancellation.Token

        If _resetSearchIndex Then
            _searchStartIndex = 0
        End If

        Dim refreshTask As System.Threading.Tasks.Task = System.Threading.Tasks.Task.Factory.StartNew(
            Sub()
                _isListLoading = True
                Me.LoadLibraryNode(CType(Me.ExplorerTreeView.SelectedNode, ItemKey), False, cancelToken, True)
            End Sub, cancelToken)
    End Sub

    ''' <summary>
    ''' Same steps as CancelListRequest, raised from the list cancel link.
    ''' </summary>
    Private Sub ListCancelLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ListCancelLink.LinkClicked
        If ListCancelLink.Tag IsNot Nothing Then
            RequestManager.StartCollection(CType(ListCancelLink.Tag, RequestType))
        End If

        _listCancellation.Cancel()
    End Sub

    ''' <summary>
    ''' Receives sub-area results for one parent node: each result becomes an Area node with a
    ''' "Loading..." placeholder child, added on the UI thread. The request takes the area GUID and
    ''' URL from the parent node.
    ''' </summary>
    Private Class AreaCollectCallback
        Implements IAreaCollector

        Private _cancellationToken As CancellationToken
        Private _count As Integer = 0
        Private _areaNode As ItemKey
        Private _treeView As TreeView
        Private _parentNode As ItemKey

        Public Sub New(treeView As TreeView, parentNode As ItemKey, cancellationToken As CancellationToken)
            _treeView = treeView
            _parentNode = parentNode
            _cancellationToken = cancellationToken
        End Sub

        Public ReadOnly Property AreaGuid As Guid Implements IAreaCollector.AreaGuid
            Get
                Return _parentNode.NodeGuid
            End Get
        End Property

        Public ReadOnly Property Url As String Implements IRemoteOperation.Url
            Get
                Return _parentNode.NodeUrl
            End Get
        End Property

        Public ReadOnly Property Token As CancellationToken Implements IRemoteOperation.CancellationToken
            Get
                Return _cancellationToken
            End Get
        End Property

        ''' <summary>
        ''' Invoke is synchronous, so the node is in the tree before OnCollect returns. A result
        ''' arriving after cancellation, or before the tree has a handle, is built but not added.
        ''' Errors are shown in a message box, not logged.
        ''' </summary>
        Public Sub OnCollect(result As CollectResult2) Implements ICollectCallback.OnCollect
            Dim area As AreaCollectResult = CType(result, AreaCollectResult)
            Try
                _count += 1
                _areaNode = New ItemKey(SPTreeNodeType.Area, area.AreaTitle, area.AreaId, area.AreaAddress, CType(Nothing, List(Of String)), "", "Entire Site")
                ' The placeholder makes GetNodeCount(True) equal 1, which is the condition
                ' AfterExpand checks before loading the area.
                _areaNode.Nodes.Add(New ItemKey(SPTreeNodeType.Search, "Loading...", CType(Nothing, List(Of String))))
                _areaNode.ToolTipText = "Url: " & area.AreaAddress & vbCrLf & "Title: " & area.AreaTitle & vbCrLf & "Name: " & area.AreaAddress

                If Not _cancellationToken.IsCancellationRequested AndAlso _treeView.IsHandleCreated Then
                    _treeView.Invoke(New TreeNodeAddDelegate(AddressOf _parentNode.Nodes.Add), New Object() {_areaNode})
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                _areaNode = Nothing
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Receives sub-web results for one parent, adds each as a Web node with a placeholder child,
    ''' and drives the tree progress bar from the total announced in OnPrepareCollect.
    ''' </summary>
    Private Class WebCollectCallback
        Implements ICollectProgress

        Private _cancellationToken As CancellationToken
        Private _webName As String
        Private _webUrl As String
        Private _webTitle As String
        Private _webNode As ItemKey
        Private _count As Integer = 0
        Private _total As Long = 0
        Private _treeView As TreeView
        Private _parentNode As ItemKey
        Private _owner As SiteExplorerControl

        Public Sub New(treeView As TreeView, parentNode As ItemKey, owner As SiteExplorerControl, cancellationToken As CancellationToken)
            _treeView = treeView
            _parentNode = parentNode
            _owner = owner
            _cancellationToken = cancellationToken
        End Sub

        Public ReadOnly Property Token As CancellationToken Implements IRemoteOperation.CancellationToken
            Get
                Return _cancellationToken
            End Get
        End Property

        ''' <summary>
        ''' _total stays 0 until this runs, and OnCollect uses it as the progress bar's Maximum.
        ''' </summary>
        Public Sub OnPrepareCollect(total As Integer) Implements ICollectProgress.OnPrepareCollect
            _total = total
            ' The announced total is stored on the parent node in jtu. ListCollectCallback uses
            ' ListCount for the same purpose.
            _parentNode.jtu = total
        End Sub

        ''' <summary>
        ''' After an uncancelled collect the bar goes back to marquee and the status panel
        ''' collapses; after cancellation the panel is left as it is.
        ''' </summary>
        Public Sub OnEndCollect() Implements ICollectProgress.OnEndCollect
            If Not _cancellationToken.IsCancellationRequested AndAlso _treeView.IsHandleCreated Then
                _treeView.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                                   _owner.TreeProgressBar.Style = ProgressBarStyle.Marquee
                                                                   _owner.TreeStatusPanel.Height = 0
                                                               End Sub))
            End If
        End Sub

        Public Sub OnCollect(result As CollectResult2) Implements ICollectCallback.OnCollect
            Dim web As WebCollectResult = CType(result, WebCollectResult)
            Try
                _webName = web.Title
                _webUrl = web.WebAddress
                _webTitle = _webName
                _count += 1
                _webNode = New ItemKey(SPTreeNodeType.Web, _webName, _webUrl, CType(Nothing, List(Of String)))
                _webNode.jtq = If(String.IsNullOrEmpty(web.iyd), "STS#0", web.iyd)
                _webNode.Nodes.Add(New ItemKey(SPTreeNodeType.Search, "Loading...", CType(Nothing, List(Of String))))
                _webNode.ToolTipText = "Url: " & _webUrl & vbCrLf & "Title: " & _webName & vbCrLf & "Name: " & _webTitle
                _webNode.SetNodeImage(SPTreeNodeType.Web)

                ' The node is added with Invoke, which returns only once the node is in the tree;
                ' the progress update uses BeginInvoke, so it reads _count and _total when it
                ' runs. Example: with a total of 5, the third result sets Maximum 5, Value 3 and
                ' the text "Loading 3 of 5...". A ProgressBar's Value may not exceed its Maximum,
                ' so the count must not pass the announced total.
                If Not _cancellationToken.IsCancellationRequested AndAlso _treeView.IsHandleCreated Then
                    _treeView.Invoke(New TreeNodeAddDelegate(AddressOf _parentNode.Nodes.Add), New Object() {_webNode})
                    _treeView.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                                       _owner.TreeProgressBar.Maximum = CInt(_total)
                                                                       If _owner.TreeProgressBar.Style <> ProgressBarStyle.Continuous Then
                                                                           _owner.TreeProgressBar.Style = ProgressBarStyle.Continuous
                                                                       End If
                                                                       _owner.TreeCancelLink.Visible = True
                                                                       _owner.TreeStatusLabel.Text = "Loading " & _count.ToString() & " of " & _total.ToString() & "..."
                                                                       _owner.TreeProgressBar.Value = _count
                                                                   End Sub))
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                _webNode = Nothing
            End Try
        End Sub

        Public ReadOnly Property Url As String Implements IRemoteOperation.Url
            Get
                Return _parentNode.NodeUrl
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Stores the announced list total on the parent node and tidies the tree status panel at the
    ''' end, like WebCollectCallback, while asking the collector for every list rather than
    ''' libraries only.
    ''' </summary>
    Private Class ListCollectCallback
        Implements IListCollector

        Private _cancellationToken As CancellationToken
        Private _listNode As ItemKey = Nothing
        Private _listTitle As String
        Private _count As Integer = 0
        Private _total As Integer = 0
        Private _listGuid As Guid
        Private _isHidden As Boolean
        Private _treeView As TreeView
        Private _parentNode As ItemKey
        Private _progressBar As ProgressBar
        Private _statusLabel As Label
        Private _owner As SiteExplorerControl
        Private _web As SharePointWeb

        Public Sub New(treeView As TreeView, parentNode As ItemKey, owner As SiteExplorerControl, cancellationToken As CancellationToken, web As SharePointWeb)
            _treeView = treeView
            _parentNode = parentNode
            _owner = owner
            _cancellationToken = cancellationToken
            _web = web
        End Sub

        Public ReadOnly Property CancellationToken As CancellationToken Implements IRemoteOperation.CancellationToken
            Get
                Return _cancellationToken
            End Get
        End Property

        ''' <summary>
        ''' Returns False when the attribute is missing or Boolean.TryParse rejects it:
        ''' Hidden="TRUE" gives True, while Hidden="1" or Hidden="yes" gives False. Any exception is
        ''' logged and also gives False.
        ''' </summary>
        Private Function GetBooleanAttribute(attributeName As String, element As XmlElement) As Boolean
            Dim value As Boolean = False
            Try
                If element.HasAttribute(attributeName) Then
                    Dim attributeText As String = element.Attributes(attributeName).Value
                    If Not Boolean.TryParse(attributeText, value) Then
                        value = False
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ListCollector", "GetBooleanAttribute", attributeName, ex.Message)
            End Try
            Return value
        End Function

        ''' <summary>
        ''' Returns an empty string, not Nothing, when the attribute is absent.
        ''' </summary>
        Private Function GetAttribute(attributeName As String, element As XmlElement) As String
            Dim value As String = String.Empty
            If element.HasAttribute(attributeName) Then
                value = element.Attributes(attributeName).Value
            End If
            Return value
        End Function

        ''' <summary>
        ''' Gathers the names of non-hidden content types from the ContentTypes child of listNode,
        ''' skipping empty names and duplicates and keeping first-seen order; for example Document,
        ''' a hidden Folder and Document again give [Document]. A failure on one element is logged
        ''' and skipped. A missing ContentTypes child is logged and returns what was gathered, and a
        ''' node with no children returns an empty list.
        ''' </summary>
        Private Function GetContentTypeNames(listNode As XmlNode) As List(Of String)
            Dim names As List(Of String) = New List(Of String)
            Try
                If listNode.ChildNodes.Count > 0 Then
                    Dim contentTypesNode As XmlNode = listNode("ContentTypes")
                    For Each element As XmlElement In contentTypesNode.ChildNodes
                        Try
                            If Not GetBooleanAttribute("Hidden", element) Then
                                Dim contentTypeName As String = GetAttribute("Name", element)
                                If Not String.IsNullOrEmpty(contentTypeName) AndAlso Not names.Contains(contentTypeName) Then
                                    names.Add(contentTypeName)
                                End If
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListCollector", "GetContentTypeNames", "ContentType", ex.Message)
                        End Try
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ListCollector", "GetContentTypeNames", ex.Message)
            End Try
            Return names
        End Function

        ''' <summary>
        ''' False asks the collector for all lists, not only document libraries.
        ''' </summary>
        Public ReadOnly Property CollectLibrariesOnly As Boolean Implements IListCollector.CollectLibrariesOnly
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The total is also stored as the parent node's ListCount, which DisplayNodeTree copies
        ''' onto rebuilt nodes.
        ''' </summary>
        Public Sub OnPrepareCollect(total As Integer) Implements ICollectProgress.OnPrepareCollect
            _total = total
            _parentNode.ListCount = total
        End Sub

        Public Sub OnEndCollect() Implements ICollectProgress.OnEndCollect
            If Not _cancellationToken.IsCancellationRequested AndAlso _treeView.IsHandleCreated Then
                _treeView.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                                   _owner.TreeProgressBar.Style = ProgressBarStyle.Marquee
                                                                   _owner.TreeStatusPanel.Height = 0
                                                               End Sub))
            End If
        End Sub

        Public ReadOnly Property Url As String Implements IRemoteOperation.Url
            Get
                Return _parentNode.NodeUrl
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Sets up a paged list-item request for a library or folder: it supplies the position,
    ''' relative URL, list GUID and CAML view, records next-page positions in the owner's
    ''' PositionHistory, and restores the tree or list status when collecting ends. It is built with
    ''' both the tree and the list view plus a files-only flag that picks the mode.
    ''' </summary>
    Private Class ListItemCollectCallback
        Implements IListItemPaging

        Private _versionFamily As SPVersionFamily = SPVersionFamily.SharePoint2013
        Private _cancellationToken As CancellationToken
        Private _treeView As TreeView
        Private _libraryNode As ItemKey
        Private _owner As SiteExplorerControl
        Private _listView As FilterListView
        Private _collectFilesOnly As Boolean
        Private _total As Long = 0
        Private _itemCount As Integer
        Private _isFirstPage As Boolean = True
        Private _keepNodes As Boolean = True
        Private _pagingStopped As Boolean = False

        Public ReadOnly Property CancellationToken As CancellationToken Implements IRemoteOperation.CancellationToken
            Get
                Return _cancellationToken
            End Get
        End Property

        Public Sub New(owner As SiteExplorerControl, treeView As TreeView, libraryNode As ItemKey, listView As FilterListView, keepNodes As Boolean, cancellationToken As CancellationToken, versionFamily As SPVersionFamily, collectFilesOnly As Boolean)
            _treeView = treeView
            _libraryNode = libraryNode
            _keepNodes = keepNodes
            _owner = owner
            _listView = listView
            _cancellationToken = cancellationToken
            _versionFamily = versionFamily
            _collectFilesOnly = collectFilesOnly
            _itemCount = 0

            ' Paging state belongs to one library at a time: a different relative URL (compared
            ' case-insensitively) resets history to [Nothing], the position to the first page and
            ' PageIndex to 0, while the same URL keeps them so arrow nodes can continue paging.
            If Not String.Equals(libraryNode.NodeRelativeUrl, owner.LastRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                _owner.PositionHistory.Clear()
                _owner.PositionHistory.Add(Nothing)
                _owner.CurrentPosition = Nothing
                _owner.PageIndex = 0
                owner.LastRelativeUrl = libraryNode.NodeRelativeUrl
            End If
        End Sub

        Public Sub OnPrepareCollect(total As Integer) Implements ICollectProgress.OnPrepareCollect
            _total = total
        End Sub

        Public Sub OnPrepareCollect() Implements ICollectListener.OnPrepareCollect
        End Sub

        ''' <summary>
        ''' Both OnEndCollect overloads do the same work. In files-only mode the list status is
        ''' cleared, the item count shown and _isListLoading reset even after cancellation, so the
        ''' Files tab can start a new load; in tree mode the status is tidied only when not
        ''' cancelled.
        ''' </summary>
        Public Sub OnEndCollect(state As ListItemCollectState) Implements ICollectListener.OnEndCollect
            If _collectFilesOnly Then
                If _treeView.IsHandleCreated Then
                    _treeView.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                                       _owner.SearchButton.Enabled = True
                                                                       _owner.ListProgressBar.Style = ProgressBarStyle.Marquee
                                                                       _owner.ListStatusPanel.Height = 0
                                                                       _owner.ItemsLabel.Text = _listView.Items.Count.ToString() & " item(s)"
                                                                       _owner._isListLoading = False
                                                                   End Sub))
                End If
            ElseIf Not _cancellationToken.IsCancellationRequested AndAlso _treeView.IsHandleCreated Then
                _treeView.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                                   _owner.TreeProgressBar.Style = ProgressBarStyle.Marquee
                                                                   _owner.TreeStatusPanel.Height = 0
                                                               End Sub))
            End If
        End Sub

        Public Sub OnEndCollect() Implements ICollectProgress.OnEndCollect
            If _collectFilesOnly Then
                If _treeView.IsHandleCreated Then
                    _treeView.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                                       _owner.SearchButton.Enabled = True
                                                                       _owner.ListProgressBar.Style = ProgressBarStyle.Marquee
                                                                       _owner.ListStatusPanel.Height = 0
                                                                       _owner.ItemsLabel.Text = _listView.Items.Count.ToString() & " item(s)"
                                                                       _owner._isListLoading = False
                                                                   End Sub))
                End If
            ElseIf Not _cancellationToken.IsCancellationRequested AndAlso _treeView.IsHandleCreated Then
                _treeView.BeginInvoke(New PagingUpdateDelegate(Sub()
                                                                   _owner.TreeProgressBar.Style = ProgressBarStyle.Marquee
                                                                   _owner.TreeStatusPanel.Height = 0
                                                               End Sub))
            End If
        End Sub

        Public Sub OnNotify(notificationEventType As NotificationEventType) Implements ICollectListener.OnNotify
        End Sub

        Public ReadOnly Property RelativeUrl As String Implements IListCollectSink.RelativeUrl
            Get
                Return _libraryNode.NodeRelativeUrl
            End Get
        End Property

        Public ReadOnly Property Url As String Implements IRemoteOperation.Url
            Get
                Return _libraryNode.NodeUrl
            End Get
        End Property

        Public ReadOnly Property ListGuid As Guid Implements IListCollectSink.ListGuid
            Get
                Return _libraryNode.NodeGuid
            End Get
        End Property

        Public ReadOnly Property ViewGuid As Guid Implements IListCollectSink.ViewGuid
            Get
                Return Guid.Empty
            End Get
        End Property

        ''' <summary>
        ''' Built fresh on each read. When the version family's integer value is 2 or less, SiteUrl
        ''' carries a CAML view that orders by FileLeafRef; for larger values SiteUrl keeps the
        ''' ConnectionSettings default. The view without ordering is used only if building the
        ''' ordered query throws.
        ''' </summary>
        Public ReadOnly Property ViewQuery As ConnectionSettings Implements IListCollectSink.ViewQuery
            Get
                Dim query As ConnectionSettings = New ConnectionSettings()
                query.VerboseLogging = False
                query.RetryOnError = False
                Try
                    If CInt(_versionFamily) <= 2 Then
                        query.SiteUrl = "<View><Query><OrderBy><FieldRef Name='FileLeafRef' /></OrderBy></Query></View>"
                    End If
                Catch ex As Exception
                    query.SiteUrl = "<View><Query></Query></View>"
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemCollector", "ViewQuery", ex.Message, query.SiteUrl)
                End Try
                query.Domain = "FileLeafRef"
                query.IsEnabled = True
                Return query
            End Get
        End Property

        Public ReadOnly Property CollectFolderOnly As Boolean Implements IListCollectSink.CollectFolderOnly
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property CollectResultType As RequestResultType Implements IListCollectSink.CollectResultType
            Get
                Return RequestResultType.DataRow
            End Get
        End Property

        ''' <summary>
        ''' Read when the request is made, so the DownArrow handler must set CurrentPosition before
        ''' calling LoadLibraryNode.
        ''' </summary>
        Public ReadOnly Property Position As Microsoft.SharePoint.Client.ListItemCollectionPosition Implements IListCollectSink.Position
            Get
                Return _owner.CurrentPosition
            End Get
        End Property

        ''' <summary>
        ''' A new, non-null position expands the library and appends a down-arrow node for the next
        ''' page, then adds the position to PositionHistory unless an entry with the same
        ''' PagingInfo, compared case-insensitively, is already there. The arrow is appended even
        ''' when such an entry is found. A Nothing position adds nothing.
        ''' </summary>
        Public Sub SetPosition(position As Microsoft.SharePoint.Client.ListItemCollectionPosition) Implements IListItemPaging.SetPosition
            If position IsNot Nothing AndAlso Not _owner.PositionHistory.Contains(position) Then
                Dim nextPageNode As ItemKey = New ItemKey(SPTreeNodeType.DownArrow)
                nextPageNode.SetNodeImage(SPTreeNodeType.DownArrow)
                If _treeView.IsHandleCreated Then
                    ' Expand runs on the UI thread and may raise AfterExpand, which loads only
                    ' when the node has a single descendant.
                    _treeView.Invoke(New PagingUpdateDelegate(Sub() _libraryNode.Expand()))
                Else
                    _libraryNode.Expand()
                End If

                If Not _pagingStopped AndAlso Not _cancellationToken.IsCancellationRequested AndAlso _treeView.IsHandleCreated Then
                    _treeView.Invoke(New TreeNodeAddDelegate(AddressOf _libraryNode.Nodes.Add), New Object() {nextPageNode})
                End If

                For Each savedPosition As Microsoft.SharePoint.Client.ListItemCollectionPosition In _owner.PositionHistory
                    If savedPosition IsNot Nothing AndAlso String.Equals(savedPosition.PagingInfo, position.PagingInfo, StringComparison.InvariantCultureIgnoreCase) Then
                        Return
                    End If
                Next

                _owner.PositionHistory.Add(position)
            End If
        End Sub

        Public Sub OnIgnore(result As CollectResult2) Implements ICollectListener.OnIgnore
        End Sub
    End Class

    ''' <summary>
    ''' Matches TreeNodeCollection.Add(TreeNode), which returns the new node's index, so AddressOf
    ''' on a node's Nodes.Add can be passed to Control.Invoke with the node as the only argument.
    ''' </summary>
    Private Delegate Function TreeNodeAddDelegate(node As TreeNode) As Integer
End Class
End Namespace
