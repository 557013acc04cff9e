Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UserGroupManagement
Imports System.Xml
Imports Pelvera.Windows.Application

Namespace Pelvera.SharePoint.Remoting

''' <summary>
''' This class represents <b>group</b> in SharePoint site.
''' </summary>
Partial Public Class SPUserGroup

    ''' <summary>
    ''' Filled by each constructor; the XML constructor leaves it Nothing.
    ''' </summary>
    Private _ParentWeb As SPWeb
    Private _GroupID As String
    Private _Name As String
    Private _Title As String
    Private _Description As String
    Private _OwnerIsUser As Boolean
    Private _GroupNode As XmlElement
    Private _OwnerId As String
    ''' <summary>
    ''' GetGroupMemeberss writes this field directly as well as returning it.
    ''' </summary>
    Private _SharePointUserCollection As SharePointUserCollection
    Private _IsRoleAssociationrequired As Boolean
    ''' <summary>
    ''' GetAssociatedRoles writes this field directly. It stays Nothing when no role lookup is asked
    ''' for, or when the client object model path finds no matching assignment.
    ''' </summary>
    Private _RoleDefinitions As SPRoleDefinitionCollection
    Private _Group As Microsoft.SharePoint.Client.Group

    ''' <summary>
    ''' Initializes a new instance of the SPUserGroup object. 
    ''' </summary>
    ''' <param name="web">This is the parent <see cref="SPWeb">SPWeb</see> for the group</param>
    ''' <param name="groupNode">This is groups xml content, it is obtained in response to SharePoint web service call</param>
    ''' <param name="isAssociatedRoleCacheRequired">Takes the decision to get group's associated role during load time</param>
    Public Sub New(ByVal web As SPWeb, ByVal groupNode As XmlElement, Optional ByVal isAssociatedRoleCacheRequired As Boolean = True)
        ' The parent web and the role flag must be set before LoadGroupDetails, which reads both.
        ' Members and roles are fetched during construction, so building a group makes remote
        ' calls.
        _ParentWeb = web
        _IsRoleAssociationrequired = isAssociatedRoleCacheRequired
        LoadGroupDetails(groupNode)
    End Sub

    ''' <summary>
    ''' Group.Owner, with its Id and PrincipalType, must already be loaded on the client context, or
    ''' the client object model throws when they are read here. Name takes the group's LoginName,
    ''' which is what role assignments are matched against.
    ''' </summary>
    Public Sub New(ByVal web As SPWeb, ByVal group As Microsoft.SharePoint.Client.Group, ByVal isAssociateRoleRequired As Boolean)
        _ParentWeb = web
        _GroupID = group.Id.ToString
        _Name = group.LoginName
        _Title = group.Title
        _OwnerId = group.Owner.Id.ToString
        _Group = group
        If group.Owner.PrincipalType = Microsoft.SharePoint.Client.Utilities.PrincipalType.User Then
            _OwnerIsUser = True
        Else
            _OwnerIsUser = False
        End If
        ' _GroupID and _Name are assigned above because the role lookup matches assignments on
        ' these fields.
        If isAssociateRoleRequired Then
            _RoleDefinitions = GetAssociatedRoles(_Name)
        End If
        _SharePointUserCollection = GetGroupMembeersCSOM(group)
    End Sub

    ''' <summary>
    ''' Copies the values of a group already read from the SOAP services and attaches the client
    ''' object model group to it.
    ''' </summary>
    Public Sub New(ByVal web As SPWeb, ByVal group As SPUserGroup, ByVal groupcsom As Microsoft.SharePoint.Client.Group, ByVal isroleAssocuationRequired As Boolean)
        _ParentWeb = web
        _GroupID = group.ID
        _Name = group.Name
        _Title = group.Name
        _OwnerId = group.OwnerID
        _OwnerIsUser = group.OwnerIsUser
        _Group = groupcsom
        If isroleAssocuationRequired Then
            _RoleDefinitions = GetAssociatedRoles(_Name)
        End If
        ' No member request is made here; the source group's Members are reused.
        _SharePointUserCollection = group.Members
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Represents the parent <see cref="SPWeb">web</see> for the current group
    ''' </summary>
    ''' <value>A <see cref="SPWeb">SPWeb</see> object</value>
    Public ReadOnly Property ParentWeb() As SPWeb
        Get
            Return _ParentWeb
        End Get
    End Property

    ''' <summary>
    ''' Represents the Identifier for the group
    ''' </summary>
    ''' <value>String represents ID for the group</value>
    Public ReadOnly Property ID() As String
        Get
            Return _GroupID
        End Get
    End Property

    ''' <summary>
    ''' Represents the name of group
    ''' </summary>
    ''' <value>String represents name of the group</value>
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    ''' <summary>
    ''' Represents the group description
    ''' </summary>
    ''' <value>String represents description of the group</value>
    Public ReadOnly Property Description() As String
        Get
            Return _Description
        End Get
    End Property

    ''' <summary>
    ''' Represents whether owner for this group is user
    ''' </summary>
    ''' <value>This property returns boolean value based on the user owns the group. If user own then it returns true, false if group own.</value>
    Public ReadOnly Property OwnerIsUser() As Boolean
        Get
            Return _OwnerIsUser
        End Get
    End Property

    ''' <summary>
    ''' Represents the Owner of the group
    ''' </summary>
    ''' <value>String represents ID for the owner of the group</value>
    Public ReadOnly Property OwnerID() As String
        Get
            Return _OwnerId
        End Get
    End Property

    ''' <summary>
    ''' Represents the user collection of the group
    ''' </summary>
    ''' <value>This property returns <see cref="SharePointUserCollection">SharePointUserCollection</see> that holds the users for the group</value>
    Public ReadOnly Property Members() As SharePointUserCollection
        Get
            Return _SharePointUserCollection
        End Get
    End Property

    ''' <summary>
    ''' Represents the associated roles for the group
    ''' </summary>
    ''' <value>This property returns <see cref="SPRoleDefinitionCollection">SPRoleDefinitionCollection</see> that holds the associated roles for the group</value>
    Public Property AssociatedRoles() As SPRoleDefinitionCollection
        Get
            Return _RoleDefinitions
        End Get
        Set(ByVal value As SPRoleDefinitionCollection)
            _RoleDefinitions = value
        End Set
    End Property

    Public ReadOnly Property CSOMGroup() As Microsoft.SharePoint.Client.Group
        Get
            Return _Group
        End Get
    End Property

#End Region

#Region "PrivateMethods"

    ''' <summary>
    ''' Load group propeties here. This method is used to parse the xml and consume the values in the group xml
    ''' </summary>
    ''' <param name="groupNode">This is groups xml content, it is obtained in response to SharePoint web service call</param>
    Private Sub LoadGroupDetails(ByVal groupNode As XmlElement)
        ' A missing attribute makes Attributes(...) return Nothing, and reading .Value then
        ' throws. The error is logged and every field after the failing one keeps its default, so
        ' the object can come back partly filled. CBool throws on text other than True, False or a
        ' number.
        Try
            _GroupID = groupNode.Attributes("ID").Value
            _Name = groupNode.Attributes("Name").Value
            _Description = groupNode.Attributes("Description").Value
            _OwnerIsUser = CBool(groupNode.Attributes("OwnerIsUser").Value)
            _OwnerId = groupNode.Attributes("OwnerID").Value
            ' ID and Name are read first because the member lookup uses the name and the role
            ' lookup matches on name or ID.
            _SharePointUserCollection = GetGroupMemeberss(_Name)
            If _IsRoleAssociationrequired = True Then
                _RoleDefinitions = GetAssociatedRoles(_Name)
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUsereGroup", "LoadGroupDetails", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets _SharePointUserCollection as well as returning it. A failed request leaves the field as
    ''' it was and returns that value. An empty response gives an empty collection.
    ''' </summary>
    Private Function GetGroupMemeberss(ByVal GroupName As String) As SharePointUserCollection
        Dim usrColl As SharePointUserCollection
        Try
            Dim requestResult As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
            Dim result As System.Xml.XmlNode = Nothing
            Dim message As String = String.Empty
            Try
                requestResult = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                requestResult.Url = Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager.GetManagementUrl(_ParentWeb.Url, Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager.SPWebServiceManagementName.UserGroup)
                requestResult.Credentials = _ParentWeb.RequestManager.Credentials
                _ParentWeb.RequestManager.AssociateCredentialConfiguration(requestResult, _ParentWeb.Url)
                result = requestResult.GetUserCollectionFromGroup(GroupName)
                _SharePointUserCollection = New SharePointUserCollection(_ParentWeb)
                If Not result Is Nothing Then
                    Dim doc As System.Xml.XmlDocument = New System.Xml.XmlDocument
                    ' Reloading the node as its own document lets GetElementsByTagName find User
                    ' elements at any depth in the response.
                    doc.LoadXml(result.OuterXml)
                    For Each node As System.Xml.XmlNode In doc.GetElementsByTagName("User")
                        ' False skips the per-user role lookup, so loading the members costs one
                        ' request instead of one per member.
                        Dim _user As SharePointUser = New SharePointUser(_ParentWeb, node, False)
                        _SharePointUserCollection.AddToCollection(_user)
                    Next
                End If
            Catch ex As Exception
                message = "Could not load user and group collection [" & Me._ParentWeb.Url & "]"
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroup", "GetGroupMembers", message, GroupName, ex.Message)
            Finally
                ' The proxy is disposed whether the request succeeds or fails.
                If Not requestResult Is Nothing Then
                    requestResult.Dispose()
                    requestResult = Nothing
                End If
            End Try
            usrColl = _SharePointUserCollection
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroup", "GetGroupMembers", ex.Message)
        Finally

        End Try
        Return usrColl
    End Function

    ''' <summary>
    ''' Sets _RoleDefinitions as well as returning it.
    ''' </summary>
    Private Function GetAssociatedRoles(ByVal groupName As String) As SPRoleDefinitionCollection
        Dim rdColl As SPRoleDefinitionCollection
        ' This test relies on later version families comparing greater. From 2010 on, the role
        ' assignments already held by the web are searched and no service is called.
        If _ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
            ' When the web holds no assignments the result is Nothing and _RoleDefinitions is left
            ' unchanged.
            If Not _ParentWeb.RoleAssignmentsCSOM Is Nothing Then
                Dim roleAssignments As System.Collections.Generic.List(Of Microsoft.SharePoint.Client.RoleAssignment) = _ParentWeb.RoleAssignmentsCSOM
                For Each roleassignment As Microsoft.SharePoint.Client.RoleAssignment In roleAssignments
                    Dim name As String = roleassignment.Member.LoginName
                    ' A failure on one assignment is logged and the search goes on with the next.
                    Try
                        ' Matches on login name, ignoring case, or on the group ID, and the first
                        ' match wins. With no match, _RoleDefinitions keeps its earlier value,
                        ' which is Nothing for a new group.
                        If (String.Equals(name, groupName, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(Me._GroupID, roleassignment.Member.Id.ToString, StringComparison.InvariantCultureIgnoreCase)) Then
                            _RoleDefinitions = New SPRoleDefinitionCollection(_ParentWeb)
                            For Each definition As Microsoft.SharePoint.Client.RoleDefinition In roleassignment.RoleDefinitionBindings
                                Dim roleDefinition As New SPRoleDefinition(_ParentWeb, definition)
                                _RoleDefinitions.AddToCollection(roleDefinition)
                            Next
                            Exit For
                        End If
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroup", " GetAssociatedRole- CSOM", ex.Message, _Name)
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
                    result = proxy.GetRoleCollectionFromGroup(groupName)
                    ' The collection is replaced only after the service answers, so a failed
                    ' request keeps the earlier roles. A Nothing response gives an empty
                    ' collection.
                    _RoleDefinitions = New SPRoleDefinitionCollection(ParentWeb)
                    If Not result Is Nothing Then
                        Dim doc As System.Xml.XmlDocument = New System.Xml.XmlDocument
                        doc.LoadXml(result.OuterXml)

                        For Each node As System.Xml.XmlNode In doc.GetElementsByTagName("Role")
                            Dim rdResult As SPRoleDefinition = New SPRoleDefinition(_ParentWeb, node, True)
                            _RoleDefinitions.AddToCollection(rdResult)
                        Next
                    End If
                Catch ex As Exception
                    message = "Could not load associated roles for group [" & groupName & "]"
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroup", "GetAssociatedRoles", message, ex.Message)
                Finally
                    If Not proxy Is Nothing Then
                        proxy.Dispose()
                        proxy = Nothing
                    End If
                End Try
                rdColl = _RoleDefinitions
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroup", "GetAssociatedRoles", ex.Message)
            Finally

            End Try
        End If

        Return rdColl
    End Function


#End Region

End Class

End Namespace
