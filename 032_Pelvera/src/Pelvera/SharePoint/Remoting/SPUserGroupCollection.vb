' Holds a web's user groups in memory and sends group changes to SharePoint. Changes go through
' the SOAP UserGroup service, with one client-object-model path for adding users. Each remote call
' builds a UserGroup proxy from the parent web's URL and request manager, and it applies the web's
' credentials before the call. Add creates the group first and then passes the same proxy to the
' role and member helpers. Member helpers swap each source login for its target login through the
' MappedUsers list before adding it. Failures are logged and reported through Boolean results or
' ByRef error messages rather than thrown.
Imports System.Drawing
Imports System.Web.Services
Imports System.Web
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application
Imports Microsoft.SharePoint.Client

Namespace Pelvera.SharePoint.Remoting

	Public Class SPUserGroupCollection
		Inherits CollectionBase

#Region " CollectionBase Overrides "

        ''' <summary>
        ''' Set once by the constructor. Every service URL, credential and user lookup in this class
        ''' is taken from this web.
        ''' </summary>
        Private parentWebReference As SPWeb

        Public Sub New(ByVal web As SPWeb)

            parentWebReference = web
        End Sub

        ''' <summary>
        ''' Changes only the in-memory list. Nothing is sent to SharePoint.
        ''' </summary>
        Public Sub AddToCollection(ByVal [group] As SPUserGroup)

            InnerList.Add([group])
        End Sub

        ''' <summary>
        ''' Changes only the in-memory list. No group is removed on the server; RemoveGroup does
        ''' that.
        ''' </summary>
        Public Sub Remove([group] As SPUserGroup)

            InnerList.Remove([group])
        End Sub

        ''' <summary>
        ''' Linear search by name, ignoring case under the current culture. It returns the first
        ''' match, so "Owners" finds a group stored as "OWNERS". It returns Nothing when no group
        ''' matches or when the lookup throws.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal userGroupName As String) As SPUserGroup

            Get
                Try
                    Dim userGroup As SPUserGroup = Nothing
                    Dim tempUserGroup As SPUserGroup

                    For i As Integer = 0 To InnerList.Count - 1

                        tempUserGroup = CType(InnerList.Item(i), SPUserGroup)
                        If [String].Compare(tempUserGroup.Name, userGroupName, True) = 0 Then

                            userGroup = tempUserGroup
                            Exit For
                        End If
                    Next

                    Return userGroup
                Catch ex As Exception

                    Return Nothing
                End Try
            End Get
        End Property

#End Region

        Public ReadOnly Property ParentWeb As SPWeb

            Get
                Return parentWebReference
            End Get
        End Property

        ''' <summary>
        ''' Source-to-target login pairs. Both AddAssociatedUsersToGroup overloads read this field
        ''' at call time, so set it before adding members.
        ''' </summary>
        Private _MappedUsers As New List(Of UserMapped)
        ''' <summary>
        ''' The setter replaces the whole list. A caller's later edits to its own list are therefore
        ''' seen by the next member add.
        ''' </summary>
        Public Property MappedUsers As List(Of UserMapped)
            Set(value As List(Of UserMapped))
                _MappedUsers = value
            End Set
            Get
                Return _MappedUsers
            End Get
        End Property

        ''' <summary>
        ''' Creates the group through the SOAP service, then adds its roles (only when
        ''' roleAssociationRequired is set) and its members. It returns True once the create call
        ''' succeeds, even if some role or member additions fail later. Those failures are only
        ''' logged by the helpers.
        ''' </summary>
        Public Function Add([group] As SPUserGroup, ByVal ownerIdentifier As String, ByVal ownerType As String, ByVal defaultUserLoginName As String, ByVal roleAssociationRequired As Boolean, ByRef errorMessage As String) As Boolean
            Dim groupAdded As Boolean = False

            ' The SOAP path below runs only when the parent web's version family is below 2.
            If parentWebReference.Version.Family >= 2 Then

            Else

                Try
                    Dim groupManager As UserGroupManagement.UserGroup

                    groupManager = Nothing
                    ' Cleared up front, so a non-empty value after the call means the create call
                    ' failed.
                    errorMessage = String.Empty

                    Try
                        groupManager = New UserGroupManagement.UserGroup()
                        groupManager.Url = HttpRequestManager.GetManagementUrl(parentWebReference.Url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                        groupManager.Credentials = parentWebReference.RequestManager.Credentials

                        parentWebReference.RequestManager.AssociateCredentialConfiguration(groupManager, parentWebReference.Url)
                        groupManager.AddGroup([group].Name, ownerIdentifier, ownerType, defaultUserLoginName, [group].Description)

                        groupAdded = True
                    Catch ex As Exception
                        errorMessage = "Could not add the Group [" + [group].Name + "] " + ex.Message

                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddGroup", errorMessage)
                    Finally

                        ' Runs in Finally so the helpers get the proxy before it is disposed just
                        ' below. Passing an empty string as errorMessage means the helpers'
                        ' messages do not reach this caller.
                        If groupAdded Then
                            If roleAssociationRequired Then
                                ' Roles go on before members. Both helpers use the URL of the
                                ' already configured proxy rather than building their own.
                                AddAssociatedRolesToGroup([group].AssociatedRoles, [group].Name, groupManager, "")
                            End If

                            AddAssociatedUsersToGroup([group].Members, [group].Name, groupManager, "")
                        End If

                        ' Disposal comes after the helper calls. Moving it ahead of them would
                        ' hand the helpers a disposed proxy.
                        If groupManager IsNot Nothing Then

                            groupManager.Dispose()
                            groupManager = Nothing
                        End If
                    End Try
                Catch ex As Exception

                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroup", "AddUser", ex.Message)
                End Try
            End If

            Return groupAdded
        End Function

        ''' <summary>
        ''' Sends new owner and description values for an existing group. The group name is passed
        ''' as both the old and the new name, so the group is never renamed here.
        ''' </summary>
        Public Function Update(ByVal groupName As String, ByVal ownerIdentifier As String, ByVal ownerType As String, ByVal description As String, ByRef errorMessage As String) As Boolean
            Dim groupUpdated As Boolean = False

            Try
                Dim groupManager As UserGroupManagement.UserGroup = Nothing

                errorMessage = String.Empty
                Try
                    groupManager = New UserGroupManagement.UserGroup()
                    groupManager.Url = HttpRequestManager.GetManagementUrl(parentWebReference.Url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                    groupManager.Credentials = parentWebReference.RequestManager.Credentials

                    parentWebReference.RequestManager.AssociateCredentialConfiguration(groupManager, parentWebReference.Url)
                    ' A failure here leaves groupUpdated False, and errorMessage then carries the
                    ' service's message.
                    groupManager.UpdateGroupInfo(groupName, groupName, ownerIdentifier, ownerType, description)

                    groupUpdated = True
                Catch ex As Exception
                    errorMessage = "Could not update the Group [" + groupName + "] " + ex.Message
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "UpdateGroup", errorMessage)
                Finally

                    If groupManager IsNot Nothing Then

                        groupManager.Dispose()
                        groupManager = Nothing
                    End If
                End Try
            Catch ex As Exception

                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroup", "AddUser", ex.Message)
            End Try

            Return groupUpdated
        End Function

        ''' <summary>
        ''' Adds the group to each role in the collection through the given proxy. When no proxy is
        ''' supplied, it builds one itself.
        ''' </summary>
        Public Sub AddAssociatedRolesToGroup(ByVal associatedRoleCollection As SPRoleDefinitionCollection, ByVal groupName As String, ByVal userManager As UserGroupManagement.UserGroup, Optional ByRef errorMessage As String = "")

            Try

                If userManager Is Nothing Then

                    userManager = New UserGroupManagement.UserGroup()

                    Dim url As String = parentWebReference.Url
                    ' A web that inherits permissions keeps its roles at the permission root. The
                    ' proxy is pointed there when a root is known, and otherwise at the web
                    ' itself.
                    If Not ParentWeb.HasUniqueSecurity Then

                        If ParentWeb.PermissionRoot IsNot Nothing Then
                            url = ParentWeb.PermissionRoot.Url
                        End If
                    End If

                    userManager.Url = HttpRequestManager.GetManagementUrl(url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                    userManager.Credentials = parentWebReference.RequestManager.Credentials

                    parentWebReference.RequestManager.AssociateCredentialConfiguration(userManager, url)
                End If

                ' Each role is tried on its own. One failed role is logged and the loop moves on,
                ' so errorMessage ends up holding only the last failure.
                For Each associatedRole As SPRoleDefinition In associatedRoleCollection

                    Try
                        ' Hidden role definitions are skipped and never assigned to the group.
                        If Not associatedRole.Hidden Then
                            userManager.AddGroupToRole(associatedRole.Name, groupName)
                        End If
                    Catch roleEx As Exception

                        errorMessage = "Could not associate role to the Group [" + groupName + "] and role [" + associatedRole.Name + " ]"
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedRolesToGroup", errorMessage, roleEx.Message)
                    End Try
                Next
            Catch ex As Exception

                errorMessage = "Could not associate role to the Group [" + groupName + "]"
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedRolesToGroup", errorMessage, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' SOAP path for adding members. Each login is mapped, resolved to a user and then added to
        ''' the group by name. When no proxy is given, one is built for the parent web's own URL,
        ''' with no permission-root lookup as in AddAssociatedRolesToGroup.
        ''' </summary>
        Public Sub AddAssociatedUsersToGroup(ByVal associatedUserCollection As SharePointUserCollection, ByVal groupName As String, ByVal userManager As UserGroupManagement.UserGroup, Optional ByRef errorMessage As String = "")

            Try

                If userManager Is Nothing Then

                    userManager = New UserGroupManagement.UserGroup()
                    userManager.Url = HttpRequestManager.GetManagementUrl(parentWebReference.Url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                    userManager.Credentials = parentWebReference.RequestManager.Credentials

                    parentWebReference.RequestManager.AssociateCredentialConfiguration(userManager, parentWebReference.Url)
                End If

                For Each associatedUser As SharePointUser In associatedUserCollection
                    Try
                        Dim targetUser As String = associatedUser.LoginName

                        ' Case-insensitive match on the source login. If several mappings match,
                        ' only the first is used.
                        Dim query = From map In _MappedUsers
                                    Where [String].Equals(map.SourceUser, associatedUser.LoginName, StringComparison.InvariantCultureIgnoreCase)
                                    Select map


                        ' With no mapping, the member's own login is used unchanged.
                        If query.Count > 0 Then
                            Dim firstgenericMap = query.First
                            targetUser = firstgenericMap.TargetUser
                        End If

                        Dim existingUser As SharePointUser = parentWebReference.AllUsers(targetUser.Substring(targetUser.LastIndexOf("\") + 1))

                        ' A user already known to the web is added with its stored name, email and
                        ' notes.
                        If existingUser IsNot Nothing Then

                            userManager.AddUserToGroup(groupName, existingUser.Name, existingUser.LoginName, existingUser.EmailId, existingUser.Notes)
                        Else

                            ' Otherwise the short name is resolved as a principal, and the
                            ' resolved account name is what gets added. Notes are left empty in
                            ' that case.
                            Dim principal As PeopleManagement.PrincipalInfo = parentWebReference.ResolvePrincipalLoginName(targetUser.Substring(targetUser.LastIndexOf("\") + 1))
                            If principal IsNot Nothing Then
                                userManager.AddUserToGroup(groupName, principal.DisplayName, principal.AccountName, principal.Email, "")

                            Else

                                ' An unresolvable user is logged and skipped, and the remaining
                                ' members are still processed.
                                errorMessage = associatedUser.Name + " is not found"
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedUserToGroup", errorMessage)
                            End If
                        End If
                    Catch userEx As Exception

                        errorMessage = "Could not associate role to the Group [" + groupName + "]"
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedUserToGroup", errorMessage, userEx.Message)
                    End Try
                Next
            Catch ex As Exception

                errorMessage = "Could not associate role to the Group [" + groupName + "]"
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedUserToGroup", errorMessage, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Client-object-model path for adding members, used only when the version family is 2 or
        ''' higher. For lower versions it does nothing. The caller must supply a ClientContext that
        ''' is already connected to the target site.
        ''' </summary>
        Public Sub AddAssociatedUsersToGroup(ByVal associatedUserCollection As SharePointUserCollection, ByVal [group] As Group, context As ClientContext, Optional ByRef errorMessage As String = "")

            If parentWebReference.Version.Family >= 2 Then

                Try

                    For Each associatedUser As SharePointUser In associatedUserCollection
                        Try
                            Dim targetUser As String = associatedUser.LoginName

                            Dim query = From map In _MappedUsers
                                        Where [String].Equals(map.SourceUser, associatedUser.LoginName, StringComparison.InvariantCultureIgnoreCase)
                                        Select map


                            If query.Count > 0 Then

                                Dim firstgenericMap = query.First
                                targetUser = firstgenericMap.TargetUser
                            End If

                            ' EnsureUser is given the full mapped login, unlike the SOAP overload,
                            ' which strips the domain part.
                            Dim siteUser As User = context.Web.EnsureUser(targetUser)
                            If siteUser IsNot Nothing Then
                                ' The site group is looked up by the group's LoginName on each
                                ' pass of the loop.
                                Dim Grp = context.Web.SiteGroups.GetByName([group].LoginName)
                                Grp.Users.AddUser(siteUser)

                                ' One ExecuteQuery per member sends both the EnsureUser and the
                                ' AddUser requests. A failure therefore affects only that member,
                                ' which is caught below.
                                context.ExecuteQuery()

                            Else
                                errorMessage = associatedUser.Name + " is not found"
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedUserToGroup-csom", errorMessage)
                            End If
                        Catch userEx As Exception
                            errorMessage = "Could not associate role to the Group [" + [group].LoginName + "]"
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedUserToGroup-csom", errorMessage, userEx.Message)
                        End Try
                    Next
                Catch ex As Exception

                    ' Logs whatever errorMessage holds at that point, which may be a message left
                    ' by an earlier member.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedUserToGroup-csom-outer", errorMessage, ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Deletes the group on the server only. An SPUserGroup kept in this collection is not
        ''' removed from the in-memory list.
        ''' </summary>
        Public Function RemoveGroup(ByVal groupName As String) As Boolean
            Dim removed As Boolean = False

            Try
                Dim userGroupManager As UserGroupManagement.UserGroup = Nothing
                ' Local only. The failure text goes to the log, and the caller sees only the False
                ' result.
                Dim errorMessage As String = String.Empty

                Try
                    userGroupManager = New UserGroupManagement.UserGroup()
                    userGroupManager.Url = HttpRequestManager.GetManagementUrl(parentWebReference.Url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                    userGroupManager.Credentials = parentWebReference.RequestManager.Credentials

                    parentWebReference.RequestManager.AssociateCredentialConfiguration(userGroupManager, parentWebReference.Url)
                    userGroupManager.RemoveGroup(groupName)

                    removed = True
                Catch ex As Exception
                    errorMessage = "Could not update the Group [" + groupName + "]"
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "Remove", errorMessage, ex.Message)
                Finally

                    If userGroupManager IsNot Nothing Then

                        userGroupManager.Dispose()
                        userGroupManager = Nothing
                    End If
                End Try
            Catch ex As Exception

                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "RemoveGroup", ex.Message)
            End Try

            Return removed
        End Function

        ''' <summary>
        ''' Removes every member from the group and, when requested, removes the group from each of
        ''' its roles. The group itself stays in place.
        ''' </summary>
        Public Function CleanupGroupAssociations(ByVal groupName As String, ByVal isRoleRemovalRequired As Boolean) As Boolean
            Dim userGroupManager As UserGroupManagement.UserGroup = Nothing
            Dim resultElement As XmlElement = Nothing
            ' Starts True, and only a SoapException sets it to False. Other exceptions leave the
            ' method after the Finally has disposed the proxy.
            Dim taskSucceed As Boolean = True

            Try
                Dim url As String = parentWebReference.Url
                ' The permission root is used whenever one is known, regardless of
                ' HasUniqueSecurity.
                If Me.ParentWeb.PermissionRoot IsNot Nothing Then
                    url = Me.ParentWeb.PermissionRoot.Url
                End If


                userGroupManager = New UserGroupManagement.UserGroup()
                userGroupManager.Url = HttpRequestManager.GetManagementUrl(url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                userGroupManager.Credentials = parentWebReference.RequestManager.Credentials

                parentWebReference.RequestManager.AssociateCredentialConfiguration(userGroupManager, url)

                ' The node returned by the service wraps the user list. Its first child is passed
                ' back as the set of users to remove.
                Dim xmlReturnNode As XmlNode = userGroupManager.GetUserCollectionFromGroup(groupName)
                userGroupManager.RemoveUserCollectionFromGroup(groupName, xmlReturnNode.FirstChild)

                ' Errors while removing roles are caught here and discarded. The method's result
                ' therefore depends only on the member removal above.
                Try
                    If isRoleRemovalRequired Then
                        ' Each child of the returned role collection carries the role name in its
                        ' "Name" attribute. The group is taken out of each of those roles.
                        For Each xmlUserGroupNode As XmlNode In userGroupManager.GetRoleCollectionFromGroup(groupName).FirstChild.ChildNodes
                            userGroupManager.RemoveGroupFromRole(xmlUserGroupNode.Attributes("Name").Value, groupName)
                        Next
                    End If
                Catch exception2 As Exception
                End Try

                taskSucceed = True

            Catch soapEx As System.Web.Services.Protocols.SoapException

                taskSucceed = False
                ' The SOAP fault detail is logged rather than the exception message, because the
                ' service puts its error text in the detail.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CleanupGroupAssociations", soapEx.Detail.InnerText)

            Finally

                If userGroupManager IsNot Nothing Then

                    userGroupManager.Dispose()
                    userGroupManager = Nothing
                End If

            End Try

            Return taskSucceed
        End Function


    End Class
    ''' <summary>
    ''' One login mapping. When members are added, a member whose login equals SourceUser (ignoring
    ''' case) is added as TargetUser instead.
    ''' </summary>
    Public Class UserMapped

        Public Sub New()

        End Sub

        Public Sub New(ByVal sUser As String, ByVal tuser As String)

            SourceUser = sUser
            TargetUser = tuser
        End Sub
        Public SourceUser As String
        Public TargetUser As String
    End Class
End Namespace
