' Gathers the user names reported back by a member-collection request. The constructor fixes the
' URL, version family and definition type, and read-only properties expose them to whatever runs
' the request. OnCollect is called once per result: it casts the result to
' MemberCollectRequestResult, so any other result type makes the cast throw. It then logs the name
' and ID and appends the name, duplicates included. CollectedUsers hands out the list field
' itself, so callers see later additions and can change its contents.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting

Namespace CollectRequests
Public Class UserCollectRequest

    Implements IMemberCollectRequest

    Private _url As String
    Private _family As SPVersionFamily
    Private _defType As SoapRequestManager.DefinitionType = Nothing
    Private _collectedUsers As List(Of String) = New List(Of String)

    Public Sub New(ByVal url As String, ByVal family As SPVersionFamily, ByVal defType As SoapRequestManager.DefinitionType)
        _url = url
        _family = family
        _defType = defType
    End Sub

    Public Sub OnCollect(ByVal result As RequestResult) Implements IMemberCollectRequest.OnCollect
        Dim memberResult As MemberCollectRequestResult = CType(result, MemberCollectRequestResult)
        Logging.LogService.Instance.WriteToLog("CollectMemberFromSoapServerRequest.OnCollect()", "User '{0}' with ID {1} found.", memberResult.UserName, memberResult.ID)
        _collectedUsers.Add(memberResult.UserName)
    End Sub

    Public ReadOnly Property Name() As String Implements IMemberCollectRequest.Name
        Get
        End Get
    End Property

    Public ReadOnly Property Type() As SoapRequestManager.DefinitionType Implements IMemberCollectRequest.Type
        Get
            Return _defType
        End Get
    End Property

    Public ReadOnly Property Family() As SPVersionFamily Implements IMemberCollectRequest.Family
        Get
            Return _family
        End Get
    End Property

    Public ReadOnly Property Url() As String Implements IRequest.Url
        Get
            Return _url
        End Get
    End Property

    Public ReadOnly Property CollectedUsers() As List(Of String)
        Get
            Return _collectedUsers
        End Get
    End Property

End Class
End Namespace
