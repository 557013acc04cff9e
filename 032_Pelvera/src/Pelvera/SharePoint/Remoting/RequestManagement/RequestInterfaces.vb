' Request contracts of the remote object model. The request managers (SOAP, CSOM, REST) call
' back through these interfaces; written from their implementers and callers.
Imports Pelvera.SharePoint.Remoting.Search

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Public Interface IRequest
        ReadOnly Property Url() As String
    End Interface

    Public Interface ICollectRequest
        Inherits IRequest
        Sub OnCollect(ByVal result As RequestResult)
    End Interface

    Public Interface IWebCollectRequest
        Inherits ICollectRequest
    End Interface

    Public Interface IViewCollectRequest
        Inherits ICollectRequest
        ReadOnly Property ListGuid() As Guid
    End Interface

    Public Interface IListItemCollectRequest
        Inherits IViewCollectRequest, IWebCollectRequest
        ReadOnly Property RelativeUrl() As String
        ReadOnly Property ViewGuid() As Guid
        ReadOnly Property ViewQuery() As SPQuery
        ReadOnly Property CollectFolderOnly() As Boolean
        ReadOnly Property CollectResultType() As RequestResultType
        Sub OnPrepareCollect()
        Sub OnIgnore(ByVal result As RequestResult)
        Sub OnEndCollect(ByVal state As ListItemCollectState)
        Sub OnNotify(ByVal notificationEventType As NotificationEventType)
    End Interface

    Public Interface IFieldCollectRequest
        Inherits ICollectRequest
        ReadOnly Property ListGuid() As Guid
    End Interface

    Public Interface IListCollectRequest
        Inherits ICollectRequest
        ReadOnly Property CollectLibrariesOnly() As Boolean
        Sub OnInventoryCollectRequest(ByVal result As RequestResult)
    End Interface

    ''' <summary>A list request narrowed by an XPath query over the list collection.</summary>
    Public Interface IListCollectQueryRequest
        Inherits IListCollectRequest
        ReadOnly Property Query() As String
    End Interface

    Public Interface ICollectInventoryRequest
        Inherits ICollectRequest
        ReadOnly Property CollectSizeOnly() As Boolean
    End Interface

    Public Interface IVersionCollectRequest
        Inherits ICollectRequest
        ReadOnly Property ListGuid() As Guid
        ReadOnly Property ServerRelativeUrl() As String
        ReadOnly Property RelativeUrl() As String
        ReadOnly Property ItemID() As Integer
        ReadOnly Property FolderUrl() As String
        ReadOnly Property ListTemplate() As Integer
        ReadOnly Property FileUrl() As String
    End Interface

    Public Interface IMemberCollectRequest
        Inherits ICollectRequest
        ReadOnly Property Name() As String
        ReadOnly Property Type() As SoapRequestManager.DefinitionType
        ReadOnly Property Family() As SPVersionFamily
    End Interface

    Public Interface IPrincipalCollectRequest
        Inherits ICollectRequest
        ReadOnly Property MaxSearchResult() As Integer
        ReadOnly Property PrincipalType() As PeopleManagement.SPPrincipalType
        ReadOnly Property SearchText() As String
    End Interface

    Public Interface IRoleDefinitionCollectRequest
        Inherits ICollectRequest
        ReadOnly Property Family() As SPVersionFamily
    End Interface

    Public Interface IAreaCollectRequest
        Inherits ICollectRequest
        ReadOnly Property AreaGuid() As Guid
    End Interface

    Public Interface IAttachmentCollectRequest
        Inherits ICollectRequest
        ReadOnly Property ListGuid() As Guid
        ReadOnly Property ListItemID() As Integer
        ReadOnly Property ParentList() As SPList
    End Interface

    Public Interface IScopeCollectRequest
        Inherits ICollectRequest
    End Interface

    Public Interface IManagedPropertyCollectRequest
        Inherits ICollectRequest
    End Interface

    Public Interface IServiceRequest
        Inherits IRequest
    End Interface

    Public Interface ISearchServiceRequest
        Inherits IServiceRequest
        Function ConnectService() As IService
    End Interface

    Public Interface IUploadRequest
        Inherits IRequest
        Sub OnUploadedCompleted(ByVal sender As Object, ByVal e As System.Net.UploadDataCompletedEventArgs)
    End Interface

    Public Interface IRemoteObject
        ReadOnly Property RequestManager() As HttpRequestManager
    End Interface

    Public Interface IRemoteStatus
        Sub ResetStatus()
        ReadOnly Property TimeVerified() As DateTime
        Sub VerifyStatus()
    End Interface

    Public Interface ICopyable(Of T, TCreate, TUpdate)
        Function GetCreateSchema() As TCreate
        Function GetUpdateSchema(ByVal source As T, ByVal copy As RemoteObjectCopyType) As TUpdate
    End Interface

    Public Interface IHttpWebRequestConfiguration
        WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean
    End Interface

End Namespace

Namespace Pelvera.SharePoint.Remoting

    Public Interface IService
        ReadOnly Property IsServiceAccessible() As Boolean
        ReadOnly Property IsServiceAvailable() As Boolean
        ReadOnly Property ServiceErrorMessage() As String
    End Interface

    Public Interface ISearchRequest
        Inherits RequestManagement.IWebCollectRequest
        ReadOnly Property SourceUrlType() As RequestManagement.RemoteObjectType
        Sub Search(Optional ByVal searchLevel As SearchType = SearchType.Any)
    End Interface

    Public Interface IMemberSearchRequest
        Sub Search(Optional ByVal searchLevel As MemberSearchType = MemberSearchType.Any)
    End Interface

    Public Interface ISecurableObject
    End Interface

    ' List is the level numbered 0: the object search stops once the list is found (ObjectSearchHandler.OnSearch reads
    ' levels from 1 on as asking for the item query).
    Public Enum SearchType
        List
        Any
        Folder
        File
        ListItem
        Descendant
    End Enum

    Public Enum MemberSearchType
        Any
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting.Search

    Public Interface ISearchCollectRequest
        Inherits RequestManagement.ICollectRequest
        ReadOnly Property SearchQuery() As Query
        ReadOnly Property SearchServiceType() As SearchServiceType
    End Interface

End Namespace

Namespace Pelvera.SharePoint.Remoting.UI.Utilities

    Public Interface ICredentialDialog
        Property UseCurrentUserContext() As Boolean
        Property UserName() As String
        ReadOnly Property Credential() As System.Net.ICredentials
    End Interface

End Namespace

Namespace Pelvera.SharePoint.Remoting.PeopleManagement

    <Flags()>
    Public Enum SPPrincipalType
        None = 0
        User = 1
        ADUser = 1
        DistributionList = 2
        DistributionGroup = 2
        SecurityGroup = 4
        ADGroup = 4
        FromActiveDirectory = 7
        SharePointGroup = 8
        All = 15
    End Enum

End Namespace
