' The names under which part 039's item selection (Dialogs/SelectItemsDialog, Wizards/Views/ItemsExportView) reaches the
' site browser and its connection: SPFolderTree is the site tree (SPTreeView) with the members the dialog calls, its
' nodes (SPWebDirectory there) are SPTreeNodes, the web it browses (SPWebBrowser there) is the SPWeb, and
' ClientWebRequestManager is the request manager (HttpRequestManager) that opens webs.
Imports System.Collections.Generic
Imports System.Net
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.SharePoint.Remoting.UI

    Public Class SPFolderTree
        Inherits SPTreeView

        Private _treeView As TreeView

        ' Designer settings of the browser.
        Public Property SelectedUrl As String = ""
        Public Property ShowFiles As Boolean
        Public Property ListItemPosition As Object
        Public Property PageIndex As Integer
        Public Property SearchText As String = ""
        Public Property SelectedDirectory As SPTreeNode
        Public Property UseCheckBoxes As Boolean

        ''' <summary>The site whose tree is shown.</summary>
        Public Property TopLevelSiteUrl As String
            Get
                Return RootUrl
            End Get
            Set(value As String)
                RootUrl = value
            End Set
        End Property

        ''' <summary>The tree whose nodes CloneTreeView shows (this tree unless another is handed in).</summary>
        Public Property TreeView As TreeView
            Get
                If _treeView Is Nothing Then Return Me
                Return _treeView
            End Get
            Set(value As TreeView)
                _treeView = value
            End Set
        End Property

        Public Function GetTreeView() As TreeView
            Return Me
        End Function

        ''' <summary>Shows the nodes of the tree handed in as TreeView, or reads the site's tree afresh.</summary>
        Public Sub CloneTreeView(ByVal useCheckBoxes As Boolean)
            Me.UseCheckBoxes = useCheckBoxes
            Me.CheckBoxes = useCheckBoxes
            If _treeView Is Nothing OrElse _treeView Is Me Then
                Load()
            Else
                Nodes.Clear()
                For Each node As TreeNode In _treeView.Nodes
                    Nodes.Add(CType(node.Clone(), TreeNode))
                Next
                _treeView = Nothing
            End If
        End Sub

        ''' <summary>The selected node (Nothing if none is selected or it is no site node).</summary>
        Public Function GetDirectory() As SPTreeNode
            Return TryCast(SelectedNode, SPTreeNode)
        End Function

        Public ReadOnly Property IsListViewActive As Boolean
            Get
                Return SubView IsNot Nothing AndAlso SubView.Visible
            End Get
        End Property

        Public Function GetSelectedListItems() As ListView.SelectedListViewItemCollection
            Return SubView.SelectedItems
        End Function

        Public Sub CollapseAllNodes()
            CollapseAll()
        End Sub

        Public Sub DeleteAllNodes()
            Nodes.Clear()
        End Sub

        ''' <summary>Reads the site's tree from its root nodes again (when a site is set).</summary>
        Public Sub ReLoadWithRootNodes(ByVal useCheckBoxes As Boolean)
            Me.UseCheckBoxes = useCheckBoxes
            Me.CheckBoxes = useCheckBoxes
            If RequestManager IsNot Nothing AndAlso Not String.IsNullOrEmpty(RootUrl) Then Load()
        End Sub

        ''' <summary>A workflow server's site is browsed as any other site.</summary>
        Public Sub NintexDataInitialize(ByVal siteUrl As String, ByVal topSiteUrl As String)
            TopLevelSiteUrl = topSiteUrl
        End Sub

    End Class

    Partial Public Class SPTreeNode

        Public ReadOnly Property ItemType As SPTreeNodeType
            Get
                Return Type
            End Get
        End Property

        Public ReadOnly Property ItemName As String
            Get
                Return Text
            End Get
        End Property

        Public ReadOnly Property ParentUrl As String
            Get
                Dim parentNode As SPTreeNode = TryCast(Parent, SPTreeNode)
                If parentNode Is Nothing Then Return Url
                Return parentNode.Url
            End Get
        End Property

        Public ReadOnly Property ListTemplateType As SPListTemplateType
            Get
                Dim value As Integer
                If Integer.TryParse(ListType, value) Then Return CType(value, SPListTemplateType)
                Return SPListTemplateType.InvalidType
            End Get
        End Property

        ''' <summary>The web template of the node's web (set when the selection reads it).</summary>
        Public Property WebTemplate As String

        Public ReadOnly Property ListCount As Integer
            Get
                Return Nodes.Count
            End Get
        End Property

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPWeb
        Implements IWeb, IGenericWeb

        Public ReadOnly Property ConnectedSiteUrl As String
            Get
                Return Url
            End Get
        End Property

        Public ReadOnly Property WebVersion As SPVersion
            Get
                Return Version
            End Get
        End Property

        ''' <summary>The web is a SharePoint site, not a workflow server's.</summary>
        Public ReadOnly Property IsNintexWebBrowser As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property NintexServerUrl As String
            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>The url the web's services are reached at.</summary>
        Public ReadOnly Property LibraryUrl As String
            Get
                Return Url
            End Get
        End Property

        Public Function GetServerInfo() As SPVersion
            Return Version
        End Function

        Public Function GetAvailableWebTemplates() As List(Of String)
            Return GetAvailableTemplates()
        End Function

        Public ReadOnly Property ListAllTemplates As List(Of String)
            Get
                Return GetAvailableTemplates()
            End Get
        End Property

#Region " Inventory (the item selection's counts) "

        Private _webCount As Integer
        Private _listCount As Integer
        Private _itemCount As Integer

        ''' <summary>Webs counted by the last CountItems/GetCount (this web and its sub webs).</summary>
        Public ReadOnly Property ContentCount As Integer
            Get
                Return _webCount
            End Get
        End Property

        ''' <summary>Lists counted by the last CountItems/GetCount.</summary>
        Public ReadOnly Property ItemListCount As Integer
            Get
                Return _listCount
            End Get
        End Property

        ''' <summary>Items of the lists counted by the last CountItems/GetCount.</summary>
        Public ReadOnly Property VSFileCount As Integer
            Get
                Return _itemCount
            End Get
        End Property

        ''' <summary>
        ''' Counts this web and its sub webs with their lists and items; the master page and theme galleries count only
        ''' when they are to be migrated.
        ''' </summary>
        Public Sub CountItems(ByVal updater As ProcessStatusUpdater, ByVal traversalOption As String, ByVal includeMasterPages As Boolean, ByVal includeThemes As Boolean)
            _webCount = 0
            _listCount = 0
            _itemCount = 0
            CountWeb(Me, includeMasterPages, includeThemes)
        End Sub

        Private Sub CountWeb(ByVal web As SPWeb, ByVal includeMasterPages As Boolean, ByVal includeThemes As Boolean)
            _webCount += 1
            For Each list As SPList In web.Lists
                Dim listUrl As String = list.AbsoluteUrl.ToLowerInvariant()
                If Not includeMasterPages AndAlso listUrl.Contains("/_catalogs/masterpage") Then Continue For
                If Not includeThemes AndAlso listUrl.Contains("/_catalogs/theme") Then Continue For
                _listCount += 1
                _itemCount += list.ItemCount
            Next
            For Each subWeb As SPWeb In web.Webs
                CountWeb(subWeb, includeMasterPages, includeThemes)
            Next
        End Sub

        Public Sub GetCount(ByVal updater As ProcessStatusUpdater, ByVal traversalOption As String, ByVal includeMasterPages As Boolean, ByVal includeThemes As Boolean) Implements IWeb.GetCount
            CountItems(updater, traversalOption, includeMasterPages, includeThemes)
        End Sub

        Public ReadOnly Property TotalFolders As Integer Implements IWeb.TotalFolders
            Get
                Return _webCount
            End Get
        End Property

        Public ReadOnly Property TotalItems As Integer Implements IWeb.TotalItems
            Get
                Return _itemCount
            End Get
        End Property

        Public ReadOnly Property TotalLists As Integer Implements IWeb.TotalLists
            Get
                Return _listCount
            End Get
        End Property

        ''' <summary>Adds the sub webs of web (all levels) to count.</summary>
        Public Sub CountItems(ByVal web As IGenericWeb, ByRef count As Integer) Implements IGenericWeb.CountItems
            For Each subWeb As SPWeb In CType(web, SPWeb).Webs
                count += 1
                subWeb.CountItems(subWeb, count)
            Next
        End Sub

        Public Function GetRemoteNode(ByVal url As String) As SPRemoteNode
            Return New SPRemoteNode(Me, url)
        End Function

        Public Function GetHierarchicalRowCount(ByVal url As String) As HierarchicalRowCount
            Return New HierarchicalRowCount(Me, url)
        End Function

        ''' <summary>The list of this web at url or holding the folder at url (Nothing if none).</summary>
        Friend Function FindListAt(ByVal url As String) As SPList
            Dim target As String = url.TrimEnd("/"c)
            For Each list As SPList In Lists
                Dim listUrl As String = list.AbsoluteUrl.TrimEnd("/"c)
                If listUrl.Length = 0 Then Continue For
                If String.Equals(target, listUrl, StringComparison.OrdinalIgnoreCase) OrElse target.StartsWith(listUrl & "/", StringComparison.OrdinalIgnoreCase) Then Return list
            Next
            Return Nothing
        End Function

#End Region

    End Class

    ''' <summary>A web whose sub webs can be counted.</summary>
    Public Interface IGenericWeb
        Sub CountItems(ByVal web As IGenericWeb, ByRef count As Integer)
    End Interface

    Partial Public Class SPVersion

        Public ReadOnly Property TemplateFamily As SPVersionFamily
            Get
                Return Family
            End Get
        End Property

    End Class

    ''' <summary>The object (web or list) at a url of a web.</summary>
    Public Class SPRemoteNode

        Private ReadOnly _web As SPWeb
        Private ReadOnly _url As String

        Public Sub New(ByVal web As SPWeb, ByVal url As String)
            _web = web
            _url = url
        End Sub

        ''' <summary>The items of the list at the url.</summary>
        Public ReadOnly Property ItemCount As Integer
            Get
                Dim list As SPList = _web.FindListAt(_url)
                If list Is Nothing Then Return 0
                Return list.ItemCount
            End Get
        End Property

        Public Function GetTraverser() As SPRemoteNode
            Return Me
        End Function

        ''' <summary>The web (objectType Web) or list (List) at url; Nothing and None for anything else.</summary>
        Public Function TraverseObjects(ByVal url As String, ByRef objectType As RemoteObjectType) As Object
            If String.Equals(url.TrimEnd("/"c), _web.Url.TrimEnd("/"c), StringComparison.OrdinalIgnoreCase) Then
                objectType = RemoteObjectType.Web
                Return _web
            End If
            Dim list As SPList = _web.FindListAt(url)
            If list IsNot Nothing Then
                objectType = RemoteObjectType.List
                Return list
            End If
            objectType = RemoteObjectType.None
            Return Nothing
        End Function

    End Class

    ''' <summary>The top level site of a web's url.</summary>
    Public NotInheritable Class TopLevelSiteExtender

        Private Sub New()
        End Sub

        Public Shared Function GetTopSiteUrl(ByVal url As String, ByVal requestManager As HttpRequestManager) As String
            Return SPSite.GetTopSiteUrl(url, requestManager)
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    ''' <summary>Counting of a web (this web, its sub webs, lists and items).</summary>
    Public Interface IWeb
        Sub GetCount(ByVal updater As ProcessStatusUpdater, ByVal traversalOption As String, ByVal includeMasterPages As Boolean, ByVal includeThemes As Boolean)
        ReadOnly Property TotalFolders As Integer
        ReadOnly Property TotalItems As Integer
        ReadOnly Property TotalLists As Integer
    End Interface

    ''' <summary>The folders below a url of a web.</summary>
    Public Class HierarchicalRowCount

        Private ReadOnly _web As SPWeb
        Private ReadOnly _url As String

        Public Sub New(ByVal web As SPWeb, ByVal url As String)
            _web = web
            _url = url
        End Sub

        ''' <summary>The folders (all levels) of the list or folder at the url.</summary>
        Public Function GetTotalFolderCount() As Integer
            Dim list As SPList = _web.FindListAt(_url)
            If list Is Nothing Then Return 0
            Dim folder As SPFolder = list.GetFolder(_url)
            If folder Is Nothing Then Return 0
            Return CountFolders(folder)
        End Function

        Private Shared Function CountFolders(ByVal folder As SPFolder) As Integer
            Dim count As Integer = 0
            For Each subFolder As SPFolder In folder.SubFolders
                count += 1 + CountFolders(subFolder)
            Next
            Return count
        End Function

        Public Function GetRowCounts() As HierarchicalRowCount
            Return Me
        End Function

        ''' <summary>The sub web counts of the web at url (objectType HierarchicalRowCountCollection).</summary>
        Public Overloads Function [GetType](ByVal url As String, ByRef objectType As RemoteObjectType) As Object
            objectType = RemoteObjectType.HierarchicalRowCountCollection
            Return New FoldersHierarchicalRowCount(_web)
        End Function

    End Class

    ''' <summary>The sub webs of a web.</summary>
    Public Class FoldersHierarchicalRowCount

        Private ReadOnly _web As SPWeb

        Public Sub New(ByVal web As SPWeb)
            _web = web
        End Sub

        ''' <summary>Adds the sub webs (all levels) to count.</summary>
        Public Sub GetCount(ByVal rowCount As FoldersHierarchicalRowCount, ByRef count As Integer)
            rowCount._web.CountItems(rowCount._web, count)
        End Sub

    End Class

    Partial Public Class HttpRequestManager

        ''' <summary>The web of the selected tree node's url (fileUrl: a file's url within it, or empty).</summary>
        Public Function GetNodeInfo(ByVal nodeUrl As String, ByRef fileUrl As String, ByVal updater As ProcessStatusUpdater) As SPWeb
            Return Connect(nodeUrl, fileUrl, updater)
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.RequestManagement.Client

    Public Class ClientWebRequestManager
        Inherits HttpRequestManager

        Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal authenticationMode As SPAuthenticationMode, ByVal provider As StsProvider, ByVal parentWindow As Form)
            MyBase.New(credentials, requestParity, authenticationMode, provider, parentWindow)
        End Sub

        ''' <summary>The folder where the manager keeps its working files (the temp storage path).</summary>
        Public Sub SetApplicationPath(ByVal path As String)
            SetCustomProxyTempFolder(path)
        End Sub

    End Class

End Namespace
