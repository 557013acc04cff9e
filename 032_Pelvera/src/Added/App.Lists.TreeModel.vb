' The other version's site tree and list view (App/Lists/SharePointTreeView, FilterListView) on the built model.
' Written from their callers: the tree's node (FolderTreeNode, on the built SPTreeNode, under the hashed member names
' the tree reads), the collector contracts its nested collectors implement (on the built request interfaces where
' they hold the same members), the personal-site page result, and the names the tree calls on the request manager,
' SPWeb, SPList and the results (each handing on to the built member). The project's Import aliases name the rest.
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.UI

Namespace App.Lists

    Public Class FolderTreeNode
        Inherits SPTreeNode

        Public SiteCollectionUrl, jtp, jtq, FileTag, BaseTypeText, IconIndex, StorageSize As String
        Public Enabled As Boolean = True
        Private ReadOnly _values As List(Of String)

        Public Sub New(ByVal nodeType As SPTreeNodeType)
            Me.New(nodeType, "", CType(Nothing, List(Of String)))
        End Sub

        Public Sub New(ByVal nodeType As SPTreeNodeType, ByVal text As String, ByVal values As List(Of String))
            Me.New(nodeType, text, "", values)
        End Sub

        Public Sub New(ByVal nodeType As SPTreeNodeType, ByVal text As String, ByVal url As String, ByVal values As List(Of String))
            Me.New(nodeType, text, Guid.Empty, url, values, "/", "/")
        End Sub

        Public Sub New(ByVal nodeType As SPTreeNodeType, ByVal text As String, ByVal id As Guid, ByVal url As String, ByVal values As List(Of String), ByVal relativeUrl As String, ByVal subsiteUrl As String)
            MyBase.New(nodeType, text, id, url, relativeUrl, subsiteUrl)
            _values = values
        End Sub

        Public ReadOnly Property NodeKind As SPTreeNodeType
            Get
                Return Type
            End Get
        End Property

        Public Property NodeUrl As String
            Get
                Return Url
            End Get
            Set(ByVal value As String)
                Url = value
            End Set
        End Property

        Public ReadOnly Property NodeGuid As Guid
            Get
                Return Guid
            End Get
        End Property

        Public Property NodeRelativeUrl As String
            Get
                Return RelativeUrl
            End Get
            Set(ByVal value As String)
                RelativeUrl = value
            End Set
        End Property

        Public Sub SetNodeImage(ByVal nodeType As SPTreeNodeType)
            SetImageInfo(nodeType)
        End Sub

        Public Sub SetNodeImage(ByVal templateId As Integer, ByVal configuration As Integer)
            SetImageInfo(templateId, configuration)
        End Sub

    End Class

    Partial Public Class SharePointTreeView

        ''' <summary>The root load (LoadResources' empty process name), as the built SPTreeView's InitializeRootNode: the
        ''' current web as a site node and, when an administration centre is set, its OneDrive node, whose expand
        ''' pages through the personal sites. Each root carries the Search placeholder, so it loads on first expand.</summary>
        Private Sub CollectToSPTreeView()
            ClearNodes(Nothing)
            Dim roots As New List(Of FolderTreeNode)
            If _currentWeb IsNot Nothing Then
                roots.Add(New FolderTreeNode(SPTreeNodeType.Site, If(ShowTitles, _currentWeb.Title, _currentWeb.Url), _currentWeb.Url, CType(Nothing, List(Of String))))
                _currentRootType = SPTreeNodeType.Root
            End If
            If Not String.IsNullOrEmpty(AdminCenterUrl) Then
                roots.Add(New FolderTreeNode(SPTreeNodeType.OneDriveAdminWeb, AdminCenterUrl, AdminCenterUrl, CType(Nothing, List(Of String))))
            End If
            For Each root As FolderTreeNode In roots
                root.SetNodeImage(root.NodeKind)
                root.Nodes.Add(New FolderTreeNode(SPTreeNodeType.Search, SharePointDefinition.ResourceStrings.fli(), CType(Nothing, List(Of String))))
                Invoke(New AddChildDelegate(AddressOf Nodes.Add), root)
            Next
        End Sub

        ''' <summary>The list collector's result handler (CollectListWithXmlResult hands each list's schema element): each list
        ''' becomes a Library node under the web's node, with the Search placeholder when folders may still load.</summary>
        Partial Private Class ListXmlCollector

            Public Sub OnCollect(ByVal result As RequestResult) Implements IListCollectRequest.OnCollect
                Dim list As System.Xml.XmlNode = CType(result, ListRequestResultEx).ListXmlNode
                Dim rootFolder As System.Xml.XmlAttribute = list.Attributes("RootFolder")
                _processed += 1
                _title = list.Attributes("Title").Value
                _listGuid = New Guid(list.Attributes("ID").Value)
                _currentNode = New FolderTreeNode(SPTreeNodeType.Library, _title, _listGuid, _parentNode.NodeUrl, Nothing, If(rootFolder Is Nothing, "/", rootFolder.Value), "/")
                _currentNode.SetNodeImage(CInt(list.Attributes("ServerTemplate").Value), -1)
                If _tree.MaxLoadLevel > SPTreeNodeType.Library Then
                    _currentNode.Nodes.Add(New FolderTreeNode(SPTreeNodeType.Search, SharePointDefinition.ResourceStrings.fli(), CType(Nothing, List(Of String))))
                End If
                _tree.Invoke(New AddChildDelegate(AddressOf _parentNode.Nodes.Add), _currentNode)
                If _tree.IsDetailViewLinked Then
                    _tree.DetailView.AddItem(_currentNode)
                End If
            End Sub

            Public Sub OnInventoryCollectRequest(ByVal result As RequestResult) Implements IListCollectRequest.OnInventoryCollectRequest
            End Sub

        End Class

    End Class

    Public Delegate Sub PagingUpdateDelegate()

    Public Interface IAreaCollector
        Inherits IAreaCollectRequest
    End Interface

    Public Interface ICollectProgress
        Inherits IWebCollectRequest
        Sub OnPrepareCollect(ByVal index As Integer)
        Sub OnEndCollect()
    End Interface

    Public Interface IListCollector
        Inherits IListCollectRequest
        ReadOnly Property CancellationToken As System.Threading.CancellationToken
        Sub OnPrepareCollect(ByVal index As Integer)
        Sub OnEndCollect()
    End Interface

    ''' <summary>The folder collector's contract: it holds no OnCollect and its ViewQuery is the copy's ConnectionSettings, so
    ''' it is no IListItemCollectRequest and the request manager does not take it.</summary>
    Public Interface ICollectListener
        ReadOnly Property Url As String
        ReadOnly Property RelativeUrl As String
        ReadOnly Property ListGuid As Guid
        ReadOnly Property ViewGuid As Guid
        ReadOnly Property ViewQuery As SiteManagement.ConnectionSettings
        ReadOnly Property CollectFolderOnly As Boolean
        ReadOnly Property CollectResultType As RequestResultType
        Sub OnPrepareCollect(ByVal index As Integer)
        Sub OnEndCollect()
        Sub OnEndCollect(ByVal state As ListItemCollectState)
        Sub OnNotify(ByVal notificationEventType As NotificationEventType)
        Sub OnIgnore(ByVal result As RequestResult)
    End Interface

    Public Interface IResultCollector
        Inherits Pelvera.SharePoint.Remoting.Search.ISearchCollectRequest
        Sub OnPrepareCollect(ByVal index As Integer)
        Sub OnEndCollect()
    End Interface

End Namespace

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    ''' <summary>The personal-site paging request (RequestType.CollectPagingPersonalSites): one page of the tenant's
    ''' personal sites, starting after TraversedCount of them, PageLimit at most (0: all).</summary>
    Public Interface IUserCollectionView
        Sub OnCollect(ByVal result As RequestResult)
        ReadOnly Property AdminCenterUrl As String
        ReadOnly Property PageLimit As Integer
        ReadOnly Property TotalUsers As Integer
        ReadOnly Property TraversedCount As Integer
        Sub EnableArrow(ByVal top As Boolean, ByVal bottom As Boolean, Optional ByVal skipCount As Integer = 0)
    End Interface

    ''' <summary>One personal site of a page: its title, address, location and storage, the tenant's count of personal
    ''' sites, how many are passed with this one, and the size of the page.</summary>
    Public Class PagingResult
        Inherits RequestResult

        Public Sub New(ByVal title As String, ByVal url As String, ByVal location As String, ByVal storage As Long, ByVal total As Integer, ByVal traversed As Integer, ByVal pageCount As Integer)
            PersonalSiteTitle = title
            PersonalSiteUrl = url
            Location = location
            StorageSize = storage
            TotalSiteCount = total
            PassedCount = traversed
            SitesPerPage = pageCount
        End Sub

        Public ReadOnly Property PersonalSiteTitle As String
        Public ReadOnly Property PersonalSiteUrl As String
        Public ReadOnly Property Location As String
        Public ReadOnly Property StorageSize As Long
        Public ReadOnly Property TotalSiteCount As Integer
        Public ReadOnly Property PassedCount As Integer
        Public ReadOnly Property SitesPerPage As Integer
    End Class

    Partial Public Class AreaRequestResult
        Public ReadOnly Property AreaTitle As String
            Get
                Return AreaName
            End Get
        End Property
        Public ReadOnly Property AreaId As Guid
            Get
                Return AreaGuid
            End Get
        End Property
        Public ReadOnly Property AreaAddress As String
            Get
                Return AreaUrl
            End Get
        End Property
    End Class

    Partial Public Class WebRequestResult
        Public ReadOnly Property WebAddress As String
            Get
                Return Url
            End Get
        End Property
        Public ReadOnly Property iyd As String
            Get
                Return Url
            End Get
        End Property
    End Class

    Partial Public Class HttpRequestManager

        ''' <summary>The tree's requests: the personal-site page here, every other kind through SendRequest.</summary>
        Public Sub DispatchCollectRequest(ByVal requestType As RequestType, ByVal request As Object, ByVal usingResumedRequest As Boolean, ByVal localCachingPath As String)
            If requestType = RequestType.CollectPagingPersonalSites Then
                CSOM.CollectPagingPersonalSites(CType(request, IUserCollectionView))
            Else
                SendRequest(requestType, CType(request, IRequest), usingResumedRequest, localCachingPath)
            End If
        End Sub

        Public Sub StartCollection(ByVal requestType As RequestType)
            CancelRequest(requestType)
        End Sub

        Public ReadOnly Property SharePointVersion As Integer
            Get
                Return CInt(VersionFamily)
            End Get
        End Property

        Public ReadOnly Property LegacyCollector As HttpRequestManager
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ModernCollector As HttpRequestManager
            Get
                Return Me
            End Get
        End Property

        Public Function ConnectWeb(ByVal url As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater, ByVal unused As Boolean) As SPWeb
            Return Connect(url, "", updater)
        End Function

        Public Function ConnectWeb(ByVal url As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As SPWeb
            Return Connect(url, "", updater)
        End Function

        ''' <summary>Whether the user (the connected one when loginName is empty) is an administrator of the site
        ''' collection at url.</summary>
        Public Function IsSiteCollectionAdmin(ByVal url As String, ByVal loginName As String) As Boolean
            Using context As ClientContext = CSOM.CreateClient(url)
                Dim user As User = If(String.IsNullOrEmpty(loginName), context.Web.CurrentUser, context.Web.EnsureUser(loginName))
                context.Load(user)
                context.ExecuteQuery()
                Return user.IsSiteAdmin
            End Using
        End Function

        ''' <summary>Makes the connected user an administrator of the site collection at siteUrl, or no longer one,
        ''' through the tenant administration site at adminUrl.</summary>
        Public Sub SetSiteAdmin(ByVal adminUrl As String, ByVal siteUrl As String, ByVal isSiteAdmin As Boolean)
            Using context As ClientContext = CSOM.CreateClient(adminUrl)
                Dim user As User = context.Web.CurrentUser
                context.Load(user)
                context.ExecuteQuery()
                Dim tenant As New Microsoft.Online.SharePoint.TenantAdministration.Tenant(context)
                tenant.SetSiteAdmin(siteUrl, user.LoginName, isSiteAdmin)
                context.ExecuteQuery()
            End Using
        End Sub

    End Class

    Partial Public Class CSOMRequestManager

        ''' <summary>Personal sites are the tenant's site collections of the personal-site template (SPSPERS), in the order
        ''' of their addresses, so that the pages stay the same from one request to the next.</summary>
        Friend Sub CollectPagingPersonalSites(ByVal request As IUserCollectionView)
            Using context As ClientContext = CreateClient(request.AdminCenterUrl)
                Dim tenant As New Microsoft.Online.SharePoint.TenantAdministration.Tenant(context)
                Dim sites = tenant.GetSiteProperties(0, True)
                context.Load(sites)
                context.ExecuteQuery()
                Dim personal As New List(Of Microsoft.Online.SharePoint.TenantAdministration.SiteProperties)
                For Each site In sites
                    If site.Template.StartsWith("SPSPERS", StringComparison.OrdinalIgnoreCase) Then personal.Add(site)
                Next
                personal.Sort(Function(a, b) String.Compare(a.Url, b.Url, StringComparison.OrdinalIgnoreCase))
                Dim skip As Integer = Math.Min(Math.Max(request.TraversedCount, 0), personal.Count)
                Dim take As Integer = If(request.PageLimit > 0, Math.Min(request.PageLimit, personal.Count - skip), personal.Count - skip)
                For index As Integer = 0 To take - 1
                    Dim site = personal(skip + index)
                    request.OnCollect(New PagingResult(site.Title, site.Url, New Uri(site.Url).Host, site.StorageUsage, personal.Count, skip + index + 1, take))
                Next
                If skip > 0 OrElse skip + take < personal.Count Then
                    request.EnableArrow(skip > 0, skip + take < personal.Count, Math.Max(0, skip - request.PageLimit))
                End If
            End Using
        End Sub

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPWeb

        Public ReadOnly Property SiteUrl As String
            Get
                Return Url
            End Get
        End Property

        ''' <summary>Drops what the web has collected (its lists), so the next use reads them again.</summary>
        Public Sub Reset()
            ResetListCollection()
        End Sub

        Public Function GetSiteCollectionById(ByVal listId As String) As SPList
            For Each list As SPList In Lists
                If list.ID.Equals(New Guid(listId)) Then Return list
            Next
            Return Nothing
        End Function

    End Class

    Partial Public Class SPList

        Public ReadOnly Property ParentWebUrl As String
            Get
                Return WebUrl
            End Get
        End Property

        Public ReadOnly Property TemplateType As Integer
            Get
                Return ServerTemplate
            End Get
        End Property

        Public ReadOnly Property RootUrl As String
            Get
                Return ServerRelativeUrl
            End Get
        End Property

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.Search

    Partial Public Class SearchRequestResult
        Public ReadOnly Property Value As String
            Get
                Return ItemType
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return Path
            End Get
        End Property
        Public ReadOnly Property Created As Date
            Get
                Return CreatedDate
            End Get
        End Property
        Public ReadOnly Property Modified As Date
            Get
                Return ModifiedDate
            End Get
        End Property
        Public ReadOnly Property Tag As String
            Get
                Return ListUrl
            End Get
        End Property
    End Class

End Namespace
