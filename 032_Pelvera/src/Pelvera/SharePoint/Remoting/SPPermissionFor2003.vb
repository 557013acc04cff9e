' Acts as the callback for a member-collection request on a SharePoint 2003 role definition.
' SPRoleDefinition.GetRoleMembers builds it with the web's URL and the role itself, then passes it
' to the request manager's SendRequest with RequestType.CollectMember. The properties tell that
' request what to query: the role's name, the RoleDefinition type, the version family and the URL.
' Each result delivered to OnCollect is appended to the owning role's RoleDefinitionMembers
' through AddMembers.
#Region "Imports"

Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

#End Region

Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Collects the members of a role definition in SharePoint 2003
    ''' </summary>
    Public Class SPPermissionFor2003
        Implements IMemberCollectRequest

#Region "Private members"

        Private _url As String
        Private _family As SPVersionFamily
        Private _roleDefinition As SPRoleDefinition = Nothing

#End Region

#Region "Constructor"

        Friend Sub New(ByVal url As String, ByVal webSite As SPWeb, ByVal roleDefinition As SPRoleDefinition)
            Me._url = url
            ' The family is read from the web once here and kept with the request.
            Me._family = webSite.Version.Family
            Me._roleDefinition = roleDefinition
        End Sub

#End Region

#Region "IMemberCollectRequest Members"

        Public Sub OnCollect(ByVal result As RequestResult) Implements IMemberCollectRequest.OnCollect
            Try
                ' A result that is not a MemberCollectRequestResult makes CType throw; that
                ' exception, like one from AddMembers, is logged and swallowed, so the caller of
                ' OnCollect never sees it.
                Dim member As MemberCollectRequestResult = CType(result, MemberCollectRequestResult)
                Me._roleDefinition.AddMembers(member)
            Catch requestException As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPRoleDefinition", "OnCollect-Enumerating members", requestException.Message)
            End Try
        End Sub

        Public ReadOnly Property Name() As String Implements IMemberCollectRequest.Name
            Get
                Return Me._roleDefinition.Name
            End Get
        End Property

        Public ReadOnly Property Type() As SoapRequestManager.DefinitionType Implements IMemberCollectRequest.Type
            Get
                Return SoapRequestManager.DefinitionType.RoleDefinition
            End Get
        End Property

        Public ReadOnly Property Family() As SPVersionFamily Implements IMemberCollectRequest.Family
            Get
                Return Me._family
            End Get
        End Property

        Public ReadOnly Property Url() As String Implements IMemberCollectRequest.Url
            Get
                Return Me._url
            End Get
        End Property

#End Region

    End Class
End Namespace
