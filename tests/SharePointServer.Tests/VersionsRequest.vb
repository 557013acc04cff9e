Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

''' <summary>
''' The version request that the program's file objects hand to HttpRequestManager.SendRequest
''' (CollectFileVersions, CollectListItemVersions): keeps what the request manager reports.
''' </summary>
Friend NotInheritable Class VersionsRequest
    Implements IVersionCollectRequest

    Private ReadOnly _webUrl As String
    Private ReadOnly _listGuid As Guid
    Private ReadOnly _itemId As Integer
    Private ReadOnly _fileUrl As String
    Public ReadOnly Results As New List(Of RequestResult)

    Public Sub New(ByVal webUrl As String, ByVal listGuid As Guid, ByVal itemId As Integer, ByVal fileUrl As String)
        _webUrl = webUrl
        _listGuid = listGuid
        _itemId = itemId
        _fileUrl = fileUrl
    End Sub

    Public Sub OnCollect(ByVal result As RequestResult) Implements ICollectRequest.OnCollect
        Results.Add(result)
    End Sub
    Public ReadOnly Property Url As String Implements IVersionCollectRequest.Url
        Get
            Return _webUrl
        End Get
    End Property
    Public ReadOnly Property ListGuid As Guid Implements IVersionCollectRequest.ListGuid
        Get
            Return _listGuid
        End Get
    End Property
    Public ReadOnly Property ServerRelativeUrl As String Implements IVersionCollectRequest.ServerRelativeUrl
        Get
            Return New Uri(_webUrl).AbsolutePath
        End Get
    End Property
    Public ReadOnly Property RelativeUrl As String Implements IVersionCollectRequest.RelativeUrl
        Get
            Return _fileUrl
        End Get
    End Property
    Public ReadOnly Property ItemID As Integer Implements IVersionCollectRequest.ItemID
        Get
            Return _itemId
        End Get
    End Property
    Public ReadOnly Property FolderUrl As String Implements IVersionCollectRequest.FolderUrl
        Get
            Return ""
        End Get
    End Property
    Public ReadOnly Property ListTemplate As Integer Implements IVersionCollectRequest.ListTemplate
        Get
            Return 0
        End Get
    End Property
    Public ReadOnly Property FileUrl As String Implements IVersionCollectRequest.FileUrl
        Get
            Return _fileUrl
        End Get
    End Property
End Class
