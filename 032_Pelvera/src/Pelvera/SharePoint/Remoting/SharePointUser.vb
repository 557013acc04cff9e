Imports System.Xml
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UserGroupManagement
Imports Pelvera.Windows.Application

Namespace Pelvera.SharePoint.Remoting

''' <summary>
''' This class represents User in SharePoint site.
''' </summary>
Public Class SharePointUser

    Private _ParentWeb As SPWeb
    Private _UserID As String
    Private _Name As String
    Private _LoginName As String
    Private _Notes As String
    Private _IsSiteAdmin As Boolean
    ''' <summary>
    ''' Set only by the XML constructor.
    ''' </summary>
    Private _UserNode As XmlElement
    ''' <summary>
    ''' Read only from XML; the other constructors leave it False.
    ''' </summary>
    Private _IsDomainGroup As Boolean
    Private _EMail As String
    Private _RoleDefinitions As SPRoleDefinitionCollection
    Private _IsRoleAssociationrequired As Boolean
    Private _Rights As SPRights
    Private _Permissions As SPBasePermission

    ''' <summary>
    ''' Initializes a new instance of the SharePointUser object. 
    ''' </summary>
    ''' <param name="web">This is the parent <see cref="SPWeb">SPWeb</see> for the user</param>
    ''' <param name="userNode">This is user's xml content, it is obtained in response to SharePoint web service call</param>
    ''' <param name="isAssociatedRoleCacheRequired">It indicates whether the user's associated role should be loaded at the time of object loarding</param>
    Public Sub New(ByVal web As SPWeb, ByVal userNode As XmlElement, Optional ByVal isAssociatedRoleCacheRequired As Boolean = True)
        ' The fields the role lookup reads must be set before LoadUserDetails runs.
        _ParentWeb = web
        _UserNode = userNode
        _IsRoleAssociationrequired = isAssociatedRoleCacheRequired
        LoadUserDetails(_UserNode)
    End Sub


    ''' <summary>
    ''' Builds a user from known values without parsing XML; IsDomainGroup stays False.
    ''' </summary>
    Public Sub New(ByVal web As SPWeb, ByVal Id As String, ByVal name As String, ByVal loginName As String, ByVal issiteAdmin As Boolean, ByVal notes As String, ByVal email As String, ByVal isAssociateRoleRequired As Boolean)
        _ParentWeb = web
        _Name = name
        _LoginName = loginName
        _Notes = notes
        _EMail = email
        _IsSiteAdmin = issiteAdmin
        _UserID = Id
        ' The return value is not kept because GetAssociatedRoles fills _RoleDefinitions itself.
        ' _LoginName and _UserID are set above because the client object model path matches on
        ' these fields, not on the argument.
        If isAssociateRoleRequired Then
            GetAssociatedRoles(loginName)
        End If
    End Sub

    Public Sub New(ByVal web As SPWeb)

    End Sub

#Region "Properties"

    ''' <summary>
    ''' Represents the Identifier for the user
    ''' </summary>
    ''' <value>String represents ID for the user</value>
    Public ReadOnly Property ID() As String
        Get
            Return _UserID
        End Get
    End Property

    ''' <summary>
    ''' Represents the name of user
    ''' </summary>
    ''' <value>String represents name of the user</value>
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    ''' <summary>
    ''' Represents the E-mail ID for the current user of the group
    ''' </summary>
    ''' <value>String represents E-mail ID of the current <see cref="SharePointUser">User</see></value>
    Public ReadOnly Property EmailId() As String
        Get
            Return _EMail
        End Get
    End Property

    ''' <summary>
    ''' Represents the login name for the user
    ''' </summary>
    ''' <value>String represents login name for <see cref="SharePointUser">User</see> object</value>
    Public ReadOnly Property LoginName() As String
        Get
            Return _LoginName
        End Get
    End Property

    ''' <summary>
    ''' Represents the extra comments for the user
    ''' </summary>
    ''' <value>Associated strings as extra comments used in <see cref="SharePointUser">User</see></value>
    Public ReadOnly Property Notes() As String
        Get
            Return _Notes
        End Get
    End Property

    ''' <summary>
    ''' Represents whether user is website admin
    ''' </summary>
    ''' <value>This property returns boolean value based on the user has site collection admin rights and false if user does not have permission.</value>
    Public ReadOnly Property IsSiteAdmin() As Boolean
        Get
            Return _IsSiteAdmin
        End Get
    End Property

    ''' <summary>
    ''' Represents whether user is a domain group
    ''' </summary>
    ''' <value>This property returns boolean value read from the user's IsDomainGroup attribute</value>
    Public ReadOnly Property IsDomainGroup() As Boolean
        Get
            Return _IsDomainGroup
        End Get
    End Property

    ''' <summary>
    ''' Represents the associated roles for the user
    ''' </summary>
    ''' <value>This property returns <see cref="SPRoleDefinitionCollection">SPRoleDefinitionCollection</see> that holds the associated roles for the user</value>
    Public Property AssociatedRoles() As SPRoleDefinitionCollection
        Get
            Return _RoleDefinitions
        End Get
        Set(ByVal value As SPRoleDefinitionCollection)
            _RoleDefinitions = value
        End Set
    End Property

    ''' <summary>
    ''' Represents the associated role rights for the user
    ''' </summary>
    ''' <value>This property returns <see cref="SPRights">SPRights</see> that holds the associated role rights for the user</value>
    Public Property AssociatedRights() As SPRights
        Get
            Return _Rights
        End Get
        Set(ByVal value As SPRights)
            _Rights = value
        End Set
    End Property

    ''' <summary>
    ''' Represents the associated role permissions for the <see cref="SharePointUser">User</see>
    ''' </summary>
    ''' <value>This property returns <see cref="SPBasePermission">SPPermission</see> that holds the associated role permissions for the <see cref="SharePointUser">User</see></value>
    Public Property AssocitedPermissions() As SPBasePermission
        Get
            Return _Permissions
        End Get
        Set(ByVal value As SPBasePermission)
            _Permissions = value
        End Set
    End Property

#End Region

#Region "PrivateMethods"
    ''' <summary>
    ''' Load user propeties here. This method is used to parse the xml and consume the values in the user's xml
    ''' </summary>
    ''' <param name="userNode">This is user's xml content, it is obtained in response to SharePoint web service call</param>
    Private Sub LoadUserDetails(ByVal userNode As XmlElement)
        ' A missing attribute, or a value CBool cannot convert, is logged. Fields after it keep
        ' their defaults and no roles are loaded.
        Try
            _UserID = userNode.Attributes("ID").Value
            _Name = userNode.Attributes("Name").Value
            _LoginName = userNode.Attributes("LoginName").Value
            _Notes = userNode.Attributes("Notes").Value
            _IsSiteAdmin = CBool(userNode.Attributes("IsSiteAdmin").Value)
            _IsDomainGroup = CBool(userNode.Attributes("IsDomainGroup").Value)
            _EMail = userNode.Attributes("Email").Value
            ' Runs after ID and LoginName are read, since the role match uses both.
            If _IsRoleAssociationrequired = True Then
                _RoleDefinitions = GetAssociatedRoles(_LoginName)
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUsereGroup", "LoadGroupDetails", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' userName is used only by the SOAP path; from SharePoint 2010 on, the match uses _LoginName
    ''' and _UserID. Sets _RoleDefinitions as well as returning it.
    ''' </summary>
    Private Function GetAssociatedRoles(ByVal userName As String) As SPRoleDefinitionCollection
        Dim rdColl As SPRoleDefinitionCollection
        If _ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
            ' Nothing is returned when the web holds no role assignments.
            If Not _ParentWeb.RoleAssignmentsCSOM Is Nothing Then
                Dim roleAssignments As System.Collections.Generic.List(Of Microsoft.SharePoint.Client.RoleAssignment) = _ParentWeb.RoleAssignmentsCSOM
                For Each roleassignment As Microsoft.SharePoint.Client.RoleAssignment In roleAssignments
                    Dim name As String = roleassignment.Member.LoginName
                    Try
                        ' The first assignment whose member matches by login name, ignoring case,
                        ' or by ID wins. Without a match the earlier roles, or Nothing, remain.
                        If (String.Equals(name, _LoginName, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(Me._UserID, roleassignment.Member.Id.ToString, StringComparison.InvariantCultureIgnoreCase)) Then
                            _RoleDefinitions = New SPRoleDefinitionCollection(_ParentWeb)
                            For Each definition As Microsoft.SharePoint.Client.RoleDefinition In roleassignment.RoleDefinitionBindings
                                Dim roleDefinition As New SPRoleDefinition(_ParentWeb, definition)
                                _RoleDefinitions.AddToCollection(roleDefinition)
                            Next
                            Exit For
                        End If
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroup", " GetAssociatedRole- CSOM", ex.Message, _LoginName)
                    End Try
                Next
                rdColl = _RoleDefinitions
            End If

        Else
            Try
                Dim proxy As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                Dim result As System.Xml.XmlNode = Nothing
                Dim message As String = String.Empty
                Try
                    proxy = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    proxy.Url = Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager.GetManagementUrl(_ParentWeb.Url, Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager.SPWebServiceManagementName.UserGroup)
                    proxy.Credentials = _ParentWeb.RequestManager.Credentials
                    _ParentWeb.RequestManager.AssociateCredentialConfiguration(proxy, _ParentWeb.Url)
                    result = proxy.GetRoleCollectionFromUser(userName)
                    ' Replaced only after the service answers, so a failed call keeps the earlier
                    ' roles. A Nothing response gives an empty collection.
                    _RoleDefinitions = New SPRoleDefinitionCollection(_ParentWeb)
                    If Not result Is Nothing Then
                        Dim doc As System.Xml.XmlDocument = New System.Xml.XmlDocument
                        doc.LoadXml(result.OuterXml)

                        For Each node As System.Xml.XmlNode In doc.GetElementsByTagName("Role")
                            ' For SharePoint 2003 only the role's Name attribute is used, and its
                            ' permissions are fetched with a further request for each role. A Role
                            ' without a Name throws, ending the loop with the roles read so far.
                            If _ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                                Dim RdData As RoleDefinitionRequestResult = _ParentWeb.RequestManager.Soap.GatherPermissionFor2003(_ParentWeb.Url, node.Attributes("Name").Value, _ParentWeb)
                                Dim rdItem As SPRoleDefinition = New SPRoleDefinition(_ParentWeb, RdData)
                                _RoleDefinitions.AddToCollection(rdItem)
                            Else
                                Dim rdItem As SPRoleDefinition = New SPRoleDefinition(_ParentWeb, node, True)
                                _RoleDefinitions.AddToCollection(rdItem)
                            End If
                        Next
                    End If
                Catch ex As Exception
                    message = "Could not load associated roles for the user [" & userName & "]"
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPGroupUser", "GetAssociatedRoles", message, ex.Message)
                Finally
                    ' The proxy is disposed on every path.
                    If Not proxy Is Nothing Then
                        proxy.Dispose()
                        proxy = Nothing
                    End If
                End Try
                rdColl = _RoleDefinitions
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPGroupUser", "GetAssociatedRoles", ex.Message)
            Finally

            End Try
        End If
        Return rdColl
    End Function

#End Region


End Class

End Namespace
