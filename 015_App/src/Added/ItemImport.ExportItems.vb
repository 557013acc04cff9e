' The items editor's (ItemImport.ItemImportForm) tree, list, view menu and advanced search of the source site, under
' the names its designer and code give them: 032's SPTreeView, SPListView, SPViewMenu and AdvancedSearch, with the
' setters and loaders the form calls (each one the property or loader of 032's control that does that work).
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.UI

''' <summary>How the items editor's tree reaches the site: through the request manager it is given.</summary>
Public Enum TreeLoadingMode
    RequestManager
End Enum

Namespace ExportItems

''' <summary>The source site's tree (032 SPTreeView) under the items editor's names.</summary>
Public Class SharePointTreeView
    Inherits SPTreeView

    Private _nodeTypes As SPTreeNodeType = SPTreeNodeType.All
    Private _expandAll As Boolean
    Private _autoExpand As Boolean = True
    Private _showLists As Boolean = True
    Private _contextId As Guid
    Private _eventHandler As Object
    Private _nodeFilter As Object

    ''' <summary>Whether a view of the list is applied to its items (set with the view's filter and id).</summary>
    Public Property IsViewApplied As Boolean

    Public Sub SetCheckBoxesEnabled(ByVal enabled As Boolean)
        CheckBoxes = enabled
    End Sub

    Public Sub SetNodeTypes(ByVal nodeTypes As SPTreeNodeType)
        _nodeTypes = nodeTypes
    End Sub

    ''' <summary>The deepest node type the tree loads (folders only, or files too; All is down to files).</summary>
    Public Sub SetNodeType(ByVal nodeType As SPTreeNodeType)
        _nodeTypes = nodeType
        EnumerationLevel = If(nodeType > SPTreeNodeType.File, SPTreeNodeType.File, nodeType)
    End Sub

    Public Sub SetExpandAll(ByVal expandAll As Boolean)
        _expandAll = expandAll
    End Sub

    Public Sub SetAutoExpand(ByVal autoExpand As Boolean)
        _autoExpand = autoExpand
    End Sub

    Public Sub SetShowLists(ByVal showLists As Boolean)
        _showLists = showLists
    End Sub

    Public Sub SetContextId(ByVal contextId As Guid)
        _contextId = contextId
    End Sub

    Public Sub SetEventHandler(ByVal handler As Object)
        _eventHandler = handler
    End Sub

    Public Sub SetNodeFilter(ByVal filter As Object)
        _nodeFilter = filter
    End Sub

    Public Sub SetRootUrl(ByVal url As String)
        RootUrl = url
    End Sub

    ''' <summary>The connected site: the tree loads and searches from it.</summary>
    Public Sub SetSiteUrl(ByVal url As String)
        RootUrl = url
    End Sub

    Public Sub SetRequestManager(ByVal manager As RequestManagement.HttpRequestManager)
        RequestManager = manager
    End Sub

    Public Sub SetSearchQuery(ByVal query As Search.Query)
        SearchQuery = query
    End Sub

    Public Sub SetQuery(ByVal query As Search.Query)
        SearchQuery = query
    End Sub

    Public Sub SetSearchServiceType(ByVal serviceType As Search.SearchServiceType)
        SearchServiceType = serviceType
    End Sub

    Public Sub SetServiceType(ByVal serviceType As Search.SearchServiceType)
        SearchServiceType = serviceType
    End Sub

    ''' <summary>The list view that shows the selected node's items.</summary>
    Public Sub SetListView(ByVal listView As SPListView)
        SubView = listView
    End Sub

    Public Sub SetViewFilter(ByVal filter As SPQuery)
        ViewQuery = filter
    End Sub

    Public Sub SetViewId(ByVal viewId As Guid)
        ViewID = viewId
    End Sub

    ''' <summary>Empties the tree before it is loaded again.</summary>
    Public Sub Initialize(ByVal mode As TreeLoadingMode)
        Nodes.Clear()
    End Sub

    Public Sub LoadSourceSiteCollectionTree(ByVal url As String)
        RootUrl = url
    End Sub

    Public Sub ReloadTreeNodes()
        Load()
    End Sub

    Public Sub LoadRootSites()
        Load()
    End Sub

    Public Sub LoadResults()
        LoadSearchResults()
    End Sub

    Public Sub RefreshNode(ByVal node As TreeNode)
        Reload(TryCast(node, SPTreeNode))
    End Sub

    ' The search address dialog's (ItemImport.SearchUrlForm) names: its designer's settings and its loader.
    Public Property EnableContextMenu As Boolean
    Public Property FilterFields As SPTreeNodeType
    Public Property LoadOnDemand As Boolean
    Public Property ShowListItemsOnly As Boolean
    Public Property UseSearchMode As Boolean
    Public Property pSearchCriteria As Object
    Public Property SPObjectModel As Object
    Public Property webProxy As Object

    ''' <summary>The web the tree starts at (its id).</summary>
    Public Property RootWebId As Guid

    Public Property WebID As Guid
        Get
            Return RootWebId
        End Get
        Set(ByVal value As Guid)
            RootWebId = value
        End Set
    End Property

    Public Property SearchServer As Search.SearchServiceType
        Get
            Return SearchServiceType
        End Get
        Set(ByVal value As Search.SearchServiceType)
            SearchServiceType = value
        End Set
    End Property

    Public Sub ReadOptimizedLoadData()
        Load()
    End Sub

End Class

''' <summary>The items of the selected node (032 SPListView).</summary>
Public Class ItemListView
    Inherits SPListView

    Public Sub SetSortingEnabled(ByVal enabled As Boolean)
        Sorting = If(enabled, SortOrder.Ascending, SortOrder.None)
    End Sub

    Public Shadows Sub ShowFolders(ByVal show As Boolean)
        MyBase.ShowFolders = show
    End Sub

End Class

''' <summary>A view of the selected list in the view menu (032 SPViewMenu).</summary>
Public Class SourceViewMenuItem
    Inherits SPViewMenu

    Public Sub New(ByVal view As SPView, ByVal eventHandler As EventHandler)
        MyBase.New(view, eventHandler)
    End Sub

    ''' <summary>The view's query, which filters the list's items.</summary>
    Public Function Filter() As SPQuery
        Return ViewQuery
    End Function

    Public Function IsApplied() As Boolean
        Return Checked
    End Function

End Class

''' <summary>The advanced search of the items editor (032 AdvancedSearch on the task's type, web and search rules).</summary>
Public Class AdvancedSearchForm
    Inherits AdvancedSearch

    Public Sub New(ByVal taskType As String, ByVal web As SPWeb, ByVal searchRules As SearchRules)
        MyBase.New(taskType, web, searchRules)
    End Sub

    Public ReadOnly Property QueryText As String
        Get
            Return query
        End Get
    End Property

    Public ReadOnly Property RefinerText As String
        Get
            Return RefinementQuery
        End Get
    End Property

End Class

''' <summary>The site collection of the connected web with its search service (its root address and scopes).</summary>
Public Class SearchSite

    Private ReadOnly _web As SPWeb

    Public Sub New(ByVal web As SPWeb)
        _web = web
    End Sub

    Public Function GetRootUrl() As String
        Return SPSite.GetTopSiteUrl(_web.Url, _web.RequestManager)
    End Function

    Public Function GetScopes() As Search.ScopeCollection
        Return _web.AssociatedSearchService.Scopes
    End Function

    ''' <summary>The queries of the site are made on its search service.</summary>
    Public Shared Widening Operator CType(ByVal site As SearchSite) As Search.SearchService
        Return site._web.AssociatedSearchService
    End Operator

End Class

End Namespace
