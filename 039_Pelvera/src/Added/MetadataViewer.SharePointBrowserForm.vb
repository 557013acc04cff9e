' What the publish wizard's content browser (MetadataViewer.SharePointBrowserForm, opened by ExportWizard.SiteSelectionPage)
' calls and no file holds, written from its halves: the browser's trees and lists (032's SPTreeView/SPListView under the
' names ITreeModel.FolderTreeView/ItemListView, with the members the form sets and calls), the view of a tree node
' (TaskTreeNode), the connected webs' lookups (the form's lookupService/secondaryLookupService are its SourceSite/
' DestinationSite webs), the search sources (032's Search.Query of the web's search service), the advanced search
' dialog (032's AdvancedSearch under the name SearchRuleApplier), the task's items (TaskSettings.ExportItems and
' ReferenceSettings under the names the form reads them by) and the handled controls that no half declares, joined to
' the controls the designer half (.InitializeControls.vb) lays out; the add (ClearSelection), which no half holds.
Imports System.Runtime.CompilerServices
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.XPlica.Exporting.Model

Namespace ITreeModel

    ''' <summary>The browser's site tree (032's SPTreeView) with the settings and calls of the form.</summary>
    Public Class FolderTreeView
        Inherits SPTreeView

        Private _contentSource As ContentSource

        ' Designer settings of the tree.
        Public Property LazyLoad As Boolean
        Public Property ObjectModelOption As Object
        Public Property QueryString As String
        Public Property SearchContext As Object
        Public Property ShowIcons As Boolean
        Public Property UseSearchService As Boolean
        Public Property WebId As Guid
        Public Property WebServiceProxy As Object
        Public Property FilterEnabled As Boolean

        ''' <summary>The level the tree enumerates down to.</summary>
        Public Property MyEnum As SPTreeNodeType
            Get
                Return EnumerationLevel
            End Get
            Set(value As SPTreeNodeType)
                EnumerationLevel = value
            End Set
        End Property

        Public Property SearchType As Search.SearchServiceType
            Get
                Return SearchServiceType
            End Get
            Set(value As Search.SearchServiceType)
                SearchServiceType = value
            End Set
        End Property

        ''' <summary>The list that shows the selected node's content.</summary>
        Public Property tabSelection As ItemListView
            Get
                Return TryCast(SubView, ItemListView)
            End Get
            Set(value As ItemListView)
                If value IsNot Nothing Then ChangeSubView(value)
            End Set
        End Property

        Public Sub SetListView(ByVal listView As ItemListView)
            ChangeSubView(listView)
        End Sub

        Public Function GetListView() As ItemListView
            Return TryCast(SubView, ItemListView)
        End Function

        Public Sub AttachListView(ByVal listView As ItemListView)
            SubView = listView
        End Sub

        Public Sub SetRequestManager(ByVal requestManager As HttpRequestManager)
            Me.RequestManager = requestManager
        End Sub

        Public Sub SetRootUrl(ByVal url As String)
            RootUrl = url
        End Sub

        Public Sub SetSiteUrl(ByVal url As String)
            RootUrl = url
        End Sub

        Public Sub SetServiceType(ByVal serviceType As Search.SearchServiceType)
            SearchServiceType = serviceType
        End Sub

        Public Sub SetNodeTypeFilter(ByVal nodeType As SPTreeNodeType)
            EnumerationLevel = nodeType
        End Sub

        ''' <summary>The list view of the tree's lists (Guid.Empty: the default view).</summary>
        Public Sub SetFilterId(ByVal viewId As Guid)
            ViewID = viewId
        End Sub

        ''' <summary>The search whose results LoadItems shows.</summary>
        Public Sub SetContentSource(ByVal source As ContentSource)
            _contentSource = source
            If source IsNot Nothing Then SearchQuery = source.Query
        End Sub

        Public Sub LoadNodes()
            Load()
        End Sub

        Public Sub LoadItems()
            LoadSearchResults()
        End Sub

        ''' <summary>Reads the node again (the whole tree when no node is selected).</summary>
        Public Sub RefreshNode(ByVal node As TreeNode)
            Dim siteNode As SPTreeNode = TryCast(node, SPTreeNode)
            If siteNode Is Nothing Then
                Load()
            Else
                Reload(siteNode)
            End If
        End Sub

    End Class

    ''' <summary>The list beside a tree (032's SPListView), with its designer settings and view levels.</summary>
    Public Class ItemListView
        Inherits SPListView

        Public Property FilterColumnIndex As Integer = -1
        Public Property FilterText As String = String.Empty
        Public Property ShowingResultsMessage As Boolean

        ''' <summary>Whether the view menu's choice shows items beside folders (the tree's level filter does the loading).</summary>
        Public Property ShowItems As Boolean = True

        Public Sub SetShowItems(ByVal showItems As Boolean)
            Me.ShowItems = showItems
        End Sub

        ''' <summary>The column of the custom filter (-1: none).</summary>
        Public Sub SetFolderLevel(ByVal columnIndex As Integer)
            FilterColumnIndex = columnIndex
        End Sub

        ''' <summary>The value of the custom filter (-1: none).</summary>
        Public Sub SetItemLevel(ByVal value As Object)
            FilterText = If(value Is Nothing OrElse Equals(value, -1), String.Empty, value.ToString())
        End Sub

    End Class

    ''' <summary>A tree node (032's SPTreeNode) as the form reads it: its type, name and web-relative url.</summary>
    Public Class TaskTreeNode

        Private ReadOnly _node As SPTreeNode

        Private Sub New(ByVal node As SPTreeNode)
            _node = node
        End Sub

        Public Shared Widening Operator CType(ByVal node As TreeNode) As TaskTreeNode
            Dim siteNode As SPTreeNode = TryCast(node, SPTreeNode)
            If siteNode Is Nothing Then Return Nothing
            Return New TaskTreeNode(siteNode)
        End Operator

        Public ReadOnly Property NodeType As SPTreeNodeType
            Get
                Return _node.Type
            End Get
        End Property

        Public ReadOnly Property NodeName As String
            Get
                Return _node.Text
            End Get
        End Property

        Public Function WebRelativeUrl() As String
            Return _node.RelativeUrl
        End Function

        Public Sub Expand()
            _node.Expand()
        End Sub

    End Class

    ''' <summary>A view entry of the trees' context menus: the search, view and filter it shows the tree by.</summary>
    Public Class MenuItemModel
        Inherits ToolStripMenuItem

        Public Property ContentSource As ContentSource
        Public Property FilterId As Guid
        Public Property FilterEnabled As Boolean

        Public Function GetContentSource() As ContentSource
            Return ContentSource
        End Function

        Public Function GetFilterId() As Guid
            Return FilterId
        End Function

        Public Function GetFilterEnabled() As Boolean
            Return FilterEnabled
        End Function

    End Class

    ''' <summary>A search of a web (032's Search.Query): its settings, its query and its result count.</summary>
    Public Class ContentSource

        Private ReadOnly _query As Search.Query
        Private ReadOnly _pathFilter As String

        Public Sub New(ByVal query As Search.Query, ByVal pathFilter As String)
            _query = query
            _pathFilter = pathFilter
        End Sub

        Public ReadOnly Property Query As Search.Query
            Get
                Return _query
            End Get
        End Property

        Public Sub SetRowLimit(ByVal rowLimit As Long)
            _query.RowLimit = rowLimit
        End Sub

        Public Sub SetStartRow(ByVal startRow As Long)
            _query.StartAt = startRow
        End Sub

        Public Sub SetResultType(ByVal resultType As Search.SearchResultType)
            _query.ResultType = resultType
        End Sub

        Public Sub SetEnableStemming(ByVal enable As Boolean)
            _query.EnableStemming = enable
        End Sub

        Public Sub SetTrimDuplicates(ByVal trim As Boolean)
            _query.TrimDuplicates = trim
        End Sub

        Public Sub SetIncludeRelevance(ByVal include As Boolean)
            _query.IncludeRelevanceResults = include
        End Sub

        ''' <summary>Whether the search returns files (items) only.</summary>
        Public Sub SetEnumerateFiles(ByVal enumerate As Boolean)
            _query.ItemsOnly = enumerate
        End Sub

        Public Sub SetQuery(ByVal queryText As String)
            _query.QueryString = queryText
        End Sub

        ''' <summary>The web the search is limited to.</summary>
        Public Function GetPathFilter() As String
            Return _pathFilter
        End Function

        Public Function GetItemCount() As Long
            Dim count As Long
            Long.TryParse(_query.Count, count)
            Return count
        End Function

        Public Function GetErrorMessage() As String
            Return _query.ErrorMessage
        End Function

    End Class

    ''' <summary>A search scope of the web's search service.</summary>
    Public Class ScopeItem

        Private ReadOnly _scope As Search.Scope

        Public Sub New(ByVal scope As Search.Scope)
            _scope = scope
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _scope.DisplayName
            End Get
        End Property

        Public Function GetId() As String
            Return _scope.ID
        End Function

    End Class

    ''' <summary>The web's search service (Nothing inside when the web has none).</summary>
    Public Class SearchServiceClient

        Private ReadOnly _service As Search.SearchService

        Public Sub New(ByVal service As Search.SearchService)
            _service = service
        End Sub

        Public ReadOnly Property Service As Search.SearchService
            Get
                Return _service
            End Get
        End Property

        Public Function GetServiceType() As Search.SearchServiceType
            If _service Is Nothing Then Return Search.SearchServiceType.None
            Return _service.ServiceType
        End Function

        Public Function GetScopes() As IEnumerable(Of ScopeItem)
            Dim scopes As New List(Of ScopeItem)
            If _service IsNot Nothing Then
                For Each scope As Search.Scope In _service.Scopes
                    scopes.Add(New ScopeItem(scope))
                Next
            End If
            Return scopes
        End Function

    End Class

    ''' <summary>The advanced search rules dialog (032's AdvancedSearch) under the form's name: the rules it edits, the
    ''' query they give and its refinement.</summary>
    Public Class SearchRuleApplier
        Inherits AdvancedSearch

        Public Sub New(ByVal web As SPWeb, ByVal rules As SearchRules)
            MyBase.New(web, rules)
        End Sub

        ''' <summary>The form hands the task's source site beside the web; the dialog reads its properties from the web.</summary>
        Public Sub New(ByVal taskSite As Object, ByVal web As SPWeb, ByVal rules As SearchRules)
            MyBase.New(web, rules)
        End Sub

        Public Sub ApplyRules(ByVal rules As SearchRules)
            SearchRules = rules
        End Sub

        Public Sub SetSearchRules(ByVal rules As SearchRules)
            SearchRules = rules
        End Sub

        Public Function GetSearchRules() As SearchRules
            Return SearchRules
        End Function

        Public Function GetSelectedPath() As String
            Return query
        End Function

        Public Function GetFilter() As String
            Return RefinementQuery
        End Function

    End Class

End Namespace

Namespace Connections

    ''' <summary>A connected web as the form's path navigation reads it: what stands at a url of it.</summary>
    Public Class SiteConnection

        Private ReadOnly _web As SPWeb

        Private Sub New(ByVal web As SPWeb)
            _web = web
        End Sub

        Public Shared Widening Operator CType(ByVal web As SPWeb) As SiteConnection
            If web Is Nothing Then Return Nothing
            Return New SiteConnection(web)
        End Operator

        ''' <summary>The web or list at the url (objectType Web or List), else Nothing (None).</summary>
        Public Function FolderExists(ByVal url As String, ByRef objectType As RemoteObjectType) As Object
            Return New SPRemoteNode(_web, url).TraverseObjects(url, objectType)
        End Function

    End Class

End Namespace

Namespace SiteContent

    ''' <summary>The list item at a url of a web (SPWeb.GetItem), as the destination path check reads it: a folder or list
    ''' takes content.</summary>
    Public Class ContentNode

        Private ReadOnly _objectType As RemoteObjectType

        Private Sub New(ByVal objectType As RemoteObjectType)
            _objectType = objectType
        End Sub

        Public Shared Widening Operator CType(ByVal item As SPListItem) As ContentNode
            If item Is Nothing Then Return Nothing
            Return New ContentNode(item.ObjectType)
        End Operator

        Public Function IsList() As Boolean
            Return _objectType = RemoteObjectType.List OrElse _objectType = RemoteObjectType.Folder OrElse _objectType = RemoteObjectType.SPFolder
        End Function

    End Class

End Namespace

Namespace MetadataViewer

    ''' <summary>The connected web's lookups under the names the browser calls them by.</summary>
    Friend Module SharePointBrowserWeb

        <Extension()>
        Public Function GetSiteUrl(ByVal web As SPWeb) As String
            Return web.Url
        End Function

        ''' <summary>The connected site (the browsers' home).</summary>
        <Extension()>
        Public Function GetRootPath(ByVal web As SPWeb) As String
            Return web.Url
        End Function

        <Extension()>
        Public Function GetObjectName(ByVal web As SPWeb) As String
            Return web.Title
        End Function

        <Extension()>
        Public Function GetServiceObject(ByVal web As SPWeb) As SPVersion
            Return web.Version
        End Function

        ''' <summary>The server's version family as a number (search is offered from 1, rule search above 2).</summary>
        <Extension()>
        Public Function GetVersion(ByVal version As SPVersion) As Integer
            Return CInt(version.Family)
        End Function

        <Extension()>
        Public Function GetObjectType(ByVal version As SPVersion) As Integer
            Return CInt(version.Family)
        End Function

        ''' <summary>The site templates of the web (the site traversal dialog offers them).</summary>
        <Extension()>
        Public Function GetListNames(ByVal web As SPWeb) As List(Of String)
            Return web.GetAvailableWebTemplates()
        End Function

        <Extension()>
        Public Function GetSearchService(ByVal web As SPWeb) As ITreeModel.SearchServiceClient
            Return New ITreeModel.SearchServiceClient(web.AssociatedSearchService)
        End Function

        ''' <summary>A search by rules (the server's query language).</summary>
        <Extension()>
        Public Function CreateQuerySource(ByVal web As SPWeb, ByVal service As ITreeModel.SearchServiceClient) As ITreeModel.ContentSource
            Return New ITreeModel.ContentSource(web.CreateFullTextSqlQuery(service.Service), web.Url)
        End Function

        ''' <summary>A keyword search.</summary>
        <Extension()>
        Public Function CreatePlainSource(ByVal web As SPWeb, ByVal service As ITreeModel.SearchServiceClient) As ITreeModel.ContentSource
            Return New ITreeModel.ContentSource(web.CreateKeywordQuery(service.Service), web.Url)
        End Function

        ''' <summary>A keyword search by the advanced rules.</summary>
        <Extension()>
        Public Function CreateDisplaySource(ByVal web As SPWeb, ByVal service As ITreeModel.SearchServiceClient) As ITreeModel.ContentSource
            Return New ITreeModel.ContentSource(web.CreateKeywordQuery(service.Service), web.Url)
        End Function

    End Module

    ''' <summary>The task's items and list references under the names the browser reads them by.</summary>
    Friend Module SharePointBrowserTask

        <Extension()>
        Public Function GetExportContent(ByVal settings As TaskSettings) As ExportItemsDataFile
            Return settings.ExportItems
        End Function

        <Extension()>
        Public Function GetExportTask(ByVal settings As TaskSettings) As ExportItemsDataFile
            Return settings.ExportItems
        End Function

        <Extension()>
        Public Function GetContentTree(ByVal settings As TaskSettings) As ExportItemsDataFile
            Return settings.ExportItems
        End Function

        <Extension()>
        Public Function GetSecondaryTree(ByVal settings As TaskSettings) As ReferenceSettingsDataFile
            Return settings.ReferenceSettings
        End Function

        <Extension()>
        Public Function GetRelationTable(ByVal references As ReferenceSettingsDataFile) As System.Data.DataTable
            Return references.ContentTable
        End Function

        ''' <summary>The task's items as the grid's row removal reads them (see TaskItemPairs).</summary>
        <Extension()>
        Public Function GetItemMappings(ByVal settings As TaskSettings) As TaskItemPairs
            Return New TaskItemPairs(settings.ExportItems)
        End Function

        ''' <summary>The list's reference, dropped once no item of the task uses the list (as the built SelectItemsDialog's
        ''' RemoveListFromReferenceSettings: the same check of the items table, then ReferenceSettings.Remove).</summary>
        <Extension()>
        Public Sub AddEntry(ByVal references As ReferenceSettingsDataFile, ByVal listUrl As String)
            references.Remove(listUrl)
        End Sub

        <Extension()>
        Public Function GetSiteConnection(ByVal settings As TaskSettings) As Object
            Return settings.SourceSite
        End Function

    End Module

    ''' <summary>
    ''' The task's (source, destination) pairs as the grid's remove step hands them on: each pair handed in is taken out of
    ''' the task's items, as the built SelectItemsDialog's remove does (ExportItems.Remove of the row's source and
    ''' destination, then the list reference check, which ProcessSelectedRows makes through AddMissingEntry).
    ''' </summary>
    Friend NotInheritable Class TaskItemPairs

        Private ReadOnly _items As ExportItemsDataFile

        Public Sub New(ByVal items As ExportItemsDataFile)
            _items = items
        End Sub

        Public Sub Add(ByVal sourcePath As String, ByVal destinationPath As String)
            _items.Remove(sourcePath, destinationPath)
        End Sub

    End Class

    ''' <summary>The site url as the browser opens it: the top level site of the url.</summary>
    Friend NotInheritable Class PathNormalizer

        Private Sub New()
        End Sub

        Public Shared Function ResolveSiteUrl(ByVal url As String, ByVal requestManager As HttpRequestManager) As String
            Return TopLevelSiteExtender.GetTopSiteUrl(url, requestManager)
        End Function

    End Class

    Partial Public Class SharePointBrowserForm

        ' The handled controls that no half declares; JoinLayoutControls gives each the control of the designer half that
        ' plays its part (EmptyActionButton, ClearDataButton, FilterButton and ReloadButton have none in the layout).
        Friend WithEvents EmptyActionButton, ClearDataButton, FilterButton, ReloadButton As Button
        Friend WithEvents MoveUpButton, MoveToTopButton, MoveDownButton, LoadButton As Button
        Friend WithEvents PrimaryGoButton, SecondaryGoButton, SearchButton, DestinationSearchButton As Button
        Friend WithEvents PrimaryRefreshButton, SecondaryRefreshButton As ToolStripButton
        Friend WithEvents NextPageButton, CurrentPageButton, PreviousPageButton As ToolStripButton
        Friend WithEvents SourceTabControl As TabControl
        Friend WithEvents TargetItemsView, secondaryList As ITreeModel.ItemListView
        Friend WithEvents SecondaryNavigateDropDown, PrimaryNavigateDropDown As ToolStripDropDownButton
        Friend WithEvents PageNumberTextBox, SecondaryPageNumberTextBox As ToolStripTextBox
        Friend WithEvents SourceSearchLinkLabel, DestinationSearchLinkLabel As LinkLabel
        Friend WithEvents ContentTreeView, FolderTree As ITreeModel.FolderTreeView
        Friend WithEvents btnAdd As Button

        Private _sourceConnection As SiteConnection
        Private _destinationConnection As SiteConnection
        Private currentPrimaryMenuItem As ITreeModel.MenuItemModel
        Private currentSecondaryMenuItem As ITreeModel.MenuItemModel
        Private _ruleSearchSource As ITreeModel.ContentSource
        Private _plainSearchSource As ITreeModel.ContentSource
        Private _displaySearchSource As ITreeModel.ContentSource
        Private _searchRuleApplier As ITreeModel.SearchRuleApplier
        Private _searchRuleDialog As ITreeModel.SearchRuleApplier

        ''' <summary>The source web (SourceSite) under the name the browsing code reads it by.</summary>
        Private ReadOnly Property lookupService As SiteConnection
            Get
                Return _sourceConnection
            End Get
        End Property

        ''' <summary>The destination web (DestinationSite).</summary>
        Private ReadOnly Property secondaryLookupService As SiteConnection
            Get
                Return _destinationConnection
            End Get
        End Property

        ''' <summary>The designer half's controls under the names the handlers are written against (by their place: the
        ''' source side's tool strips, text boxes and buttons below the source tree, the destination's above the
        ''' destination tree, the four order buttons beside the grid from top to bottom).</summary>
        Private Sub JoinLayoutControls()
            LoadButton = CancelButton2
            FolderTree = PrimaryTree
            SourceTabControl = MainTabControl
            PrimaryRefreshButton = ToolbarNewButton
            SecondaryRefreshButton = ToolbarCopyButton
            PrimaryNavigateDropDown = HistoryDropDown
            SecondaryNavigateDropDown = ViewDropDown
            PrimaryGoButton = ExtraButton
            SecondaryGoButton = RunButton
            SearchButton = CloseButton
            DestinationSearchButton = BrowseButton2
            SourceSearchLinkLabel = DestinationLink
            DestinationSearchLinkLabel = SourceLink
            NextPageButton = ToolbarHelpButton
            CurrentPageButton = ApplyButton
            PreviousPageButton = ClearButton
            PageNumberTextBox = FilterTextBox
            SecondaryPageNumberTextBox = SecondaryFilterBox
            MoveToTopButton = ApplyButton2
            MoveUpButton = BrowseButton
            MoveDownButton = btnAdd
            MoveToBottomButton = btnAdd
            TargetItemsView = SourceView
            secondaryList = ItemList
            ContentTreeView = DetailsPanel
        End Sub

        ''' <summary>Whether the side's web (the source when isSource) has a search service to ask.</summary>
        Private Function CanSearch(ByVal query As String, ByVal isSource As Boolean) As Boolean
            Dim web As SiteConnection = If(isSource, lookupService, secondaryLookupService)
            Return web IsNot Nothing AndAlso web.AssociatedSearchService IsNot Nothing AndAlso web.AssociatedSearchService.IsServiceAccessible
        End Function

        ''' <summary>The grid's button column: the row's traversal settings.</summary>
        Private Sub ProcessGridButtonClick()
            UpdateTreeNodeSettings()
        End Sub

        ''' <summary>
        ''' Adds the source content chosen (the items selected in the source list, else the selected source node) to the
        ''' task's items for the selected destination node, with its list reference; what can't be added is kept in
        ''' _destinationSelectedItems, which the close check reports.
        ''' </summary>
        Private Sub ClearSelection()
            Dim destination As SPTreeNode = Nothing
            Dim sources As New List(Of SPTreeNode)
            Invoke(New MethodInvoker(Sub()
                                         destination = TryCast(SecondaryTree.SelectedNode, SPTreeNode)
                                         For Each item As ListViewItem In ContentView.SelectedItems
                                             If TypeOf item.Tag Is SPTreeNode Then sources.Add(CType(item.Tag, SPTreeNode))
                                         Next
                                         If sources.Count = 0 AndAlso TypeOf PrimaryTree.SelectedNode Is SPTreeNode Then sources.Add(CType(PrimaryTree.SelectedNode, SPTreeNode))
                                     End Sub))
            If destination Is Nothing Then Return
            Dim baseType As Integer
            Integer.TryParse(destination.BaseType, baseType)
            Dim destinationPath As String = destination.AbsoluteUrl.TrimEnd("/"c)
            For Each source As SPTreeNode In sources
                Dim sourcePath As String = source.AbsoluteUrl.TrimEnd("/"c)
                Dim listUrl As String = If(String.IsNullOrEmpty(source.ListUrl), sourcePath, source.ListUrl.TrimEnd("\"c, "/"c))
                If _taskSettings.ExportItems.Find(sourcePath, destinationPath) IsNot Nothing Then Continue For
                Dim added As Boolean = CBool(Invoke(New Func(Of Boolean)(Function() _taskSettings.ExportItems.Add(sourcePath, destinationPath, source.Text, listUrl, "", "", CInt(source.Type), False, False, False, "", baseType, "", False, "", "", "", "", False, False, "", "", ""))))
                If added Then
                    Invoke(New ItemValidationHandler(AddressOf _taskSettings.ReferenceSettings.Add), listUrl, "", CInt(source.Type))
                Else
                    _destinationSelectedItems.Add(sourcePath)
                End If
            Next
        End Sub

    End Class

End Namespace

Namespace WizardViews

    Partial Public Class ProgressReporter

        Public Sub UpdateItemName(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        Public Sub UpdateStatusText(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        Public Sub StartProcessing(ByVal busy As Boolean)
            ProgressMarquee = busy
        End Sub

        Public Sub ShowLoadingImage(ByVal show As Boolean)
            ProgressMarquee = show
        End Sub

    End Class

    Partial Public Class StatusEventArgs

        ''' <summary>The key the screen posted.</summary>
        Public Function GetValue() As String
            Return Key
        End Function

    End Class

End Namespace

Namespace AppHost

    Partial Public NotInheritable Class GridHelper

        ''' <summary>The painting lock of the grid (IntPtr.Zero ends it).</summary>
        Public Shared Sub SetRedrawHandle(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

        Public Shared Sub SetDoubleBuffered(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

    End Class

End Namespace

Namespace RemotingHelpers

    Partial Public NotInheritable Class CsvFormatter

        ''' <summary>A url as a search query holds it.</summary>
        Public Shared Function EscapeUrl(ByVal url As String) As String
            Return Uri.EscapeUriString(url)
        End Function

    End Class

End Namespace
