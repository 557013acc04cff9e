' Manages the security groups of one SharePoint web for a sync run: it reports the web's roles and
' groups to an IAssignmentHandler, creates, updates and deletes groups, binds groups to role
' definitions, adds users, and clears a group's members and role bindings. Version.VersionFamily
' chooses the route: from 2 upward some steps use the client object model, and otherwise
' everything goes through the SOAP UserGroup proxy. Each SOAP call builds its proxy the same way
' (BuildServiceUrl, SiteHelper.Credentials, ApplySoapAuthentication) and disposes it in a Finally.
' CreateGroup hands its open proxy to AddGroupToRoles and AddUsersToGroup, which dispose only
' proxies they created themselves. Most failures are written to the error log and reported through
' return values or a ByRef message rather than thrown. Option Compare Text makes the string =
' comparisons below case-insensitive, including the user-mapping lookups.
Option Compare Text

Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.Utilities
Imports App.SharePointSync
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement
    Partial Public Class SharePointWeb
        Implements IDisposable, IRemoteObject, Pelvera.SharePoint.Remoting.RequestManagement.ICopyable(Of SharePointWeb, Pelvera.SharePoint.Remoting.Schema.XWebCreate, Pelvera.SharePoint.Remoting.Schema.XWebUpdate)

        ''' <summary>
        ''' Per-web state of the partial class; the methods in this part reach the site through
        ''' properties such as SiteUrl, Version, RootWeb and WebInfo rather than through these
        ''' fields directly.
        ''' </summary>
        Private _pendingRoles As List(Of FieldDefinition.FieldSchemaReader.FieldSetting)
        Private _requestOptions As Global.SiteManagement.ListDefinition
        Private _groupName As String
        Private _siteUrl As String
        Private _description As String
        Private _lastErrorCode As Integer
        Private _parentSettings As SiteVersion
        Private _cachedParentWeb As SharePointWeb
        Private _cachedRootWeb As SharePointWeb
        Private _childManager As SharePointWeb
        Private _clientContext As Microsoft.SharePoint.Client.ClientContext
        Private _web As Microsoft.SharePoint.Client.Web
        Private _languageId As Integer
        Private _itemCount As Integer
        Private _displayOptions As DisplayOptions
        Private _listCollection As Pelvera.SharePoint.Remoting.SPListCollection
        Private _roleDefinitions As Microsoft.SharePoint.Client.RoleDefinitionCollection
        Private _groupCache As FieldCollection2
        Private _childWebs As RoleDefinitionCollection2
        Private _idToNameMap As Dictionary(Of Integer, String)
        Private _fieldSettings As SubArea
        Private _hasUniquePermissions As Boolean
        Private _featureXml As XmlDocument
        Private _groupProperties As Dictionary(Of String, String)
        Private _roleProperties As Dictionary(Of String, String)
        Private _activatedFeatures As List(Of String)
        Private _extraFeatures As List(Of String)
        Private _roleAssignmentCache As List(Of Microsoft.SharePoint.Client.RoleAssignment)
        Private _configXml As XmlDocument
        Private _managementClient As SharePointConnection
        Private _connectionHandle As b.ErrorLogSink
        Private _connectionInfo As SearchQueries.SearchServiceClient
        Private _webTemplate As String
        Private _customCss As String

        ''' <summary>
        ''' Passes every role definition in WebInfo to the handler without filtering; an exception
        ''' thrown by the handler is not caught here.
        ''' </summary>
        Public Sub ReportUnavailableRoles(ByVal managerCallBack As IAssignmentHandler)
            For Each role As RoleDefinitionItem In WebInfo
                managerCallBack.OnCreateUnavailableRole(role)
            Next
        End Sub

        ''' <summary>
        ''' On the modern route each group is reported through FindUser; on the SOAP route each
        ''' group element of the web's group collection becomes a SecurityGroup2. Failures are
        ''' logged per item and the loop continues.
        ''' </summary>
        Public Sub ReportUnavailableGroups(ByVal managerCallBack As IAssignmentHandler)
            If Version.VersionFamily >= 2 Then
                ' The groups arrive as role assignments, so each one's Member has to be inspected
                ' to tell groups from users.
                Dim groupsColl As List(Of RoleAssignment) = SiteHelper.ModernCollector.GetSiteGroupCollection(Me)
                Dim clientContext As ClientContext = SiteHelper.GetClientContext(SiteUrl)
                clientContext.Load(clientContext.Web.SiteGroups)
                clientContext.ExecuteQuery()
                For Each _group As RoleAssignment In groupsColl
                    Dim username As String = String.Empty
                    Try
                        ' Only non-user principals are reported; assignments held directly by
                        ' users are skipped without logging.
                        If _group.Member.PrincipalType <> PrincipalType.User Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ErrorLogSourceName(), Resources2.MessageStrings.Web017(), Resources2.MessageStrings.Web020())
                            ' Member is loaded and the query executed once per assignment, so
                            ' LoginName is populated before it is read; this is one server round
                            ' trip per group.
                            clientContext.Load(_group.Member)
                            clientContext.ExecuteQuery()
                            username = _group.Member.LoginName
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ErrorLogSourceName(), Resources2.MessageStrings.Web017(), Resources2.MessageStrings.Web021())
                            Dim objGroup As SecurityGroup2 = Me.FindUser(username, True)
                            managerCallBack.OnCreateUnavailableGroup(objGroup)
                        End If
                    Catch ex As Exception
                        ' username is still empty if the failure happened before LoginName was
                        ' read, so the log entry then carries no name.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ErrorLogSourceName(), Resources2.MessageStrings.Web017(), ex.Message, username)
                    End Try
                Next

            Else
                ' SOAP route, used when VersionFamily is below 2.
                Dim MThServer As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                Dim trGroups As XmlNode = Nothing
                Dim exceptionMessage As String = String.Empty
                Try
                    MThServer = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    MThServer.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.UserGroup)
                    MThServer.Credentials = SiteHelper.Credentials
                    SiteHelper.ApplySoapAuthentication(MThServer, SiteUrl)
                    trGroups = MThServer.GetGroupCollectionFromWeb
                    Dim inpXMLDoc As New XmlDocument
                    ' The returned node is reparsed into its own XmlDocument so that
                    ' GetElementsByTagName can search it by the element name taken from the
                    ' resources.
                    inpXMLDoc.LoadXml(trGroups.OuterXml)
                    For Each tn As XmlElement In inpXMLDoc.GetElementsByTagName(Resources2.MessageStrings.MForGroup())
                        Try
                            ' A malformed element only loses that group: it is logged with its
                            ' OuterXml and the remaining elements are still reported.
                            Dim group As New SecurityGroup2(Me, tn, True)
                            managerCallBack.OnCreateUnavailableGroup(group)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.UserGroupLogSource(), Resources2.MessageStrings.Web001(), Resources2.MessageStrings.Web002(), ex.Message, tn.OuterXml)
                        End Try
                    Next
                Catch ex As Exception
                    ' A failure of the service call or of parsing is logged and swallowed; the
                    ' handler may already have received some groups before it.
                    exceptionMessage = String.Concat(Resources2.MessageStrings.Web003(), SiteUrl, Resources2.MessageStrings.Web004())
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ErrorLogSourceName(), Resources2.MessageStrings.Web005(), exceptionMessage, ex.Message)
                Finally
                    If Not MThServer Is Nothing Then
                        MThServer.Dispose()
                        MThServer = Nothing
                    End If
                End Try
            End If

        End Sub

        ''' <summary>
        ''' This returns True only when AddGroup itself succeeded. Role and member failures after
        ''' that are logged inside the helper methods and do not change the result. Only the member
        ''' helper is given exceptionMessage, so a role failure leaves the caller's message empty.
        ''' </summary>
        Public Function CreateGroup(ByVal group As SecurityGroup2, ByVal userMappings As List(Of NameValuePair), ByVal title As String, ByVal description As String, ByVal ownerLoginName As String, ByVal copyRoles As Boolean, ByRef exceptionMessage As String) As Boolean

            ' Set only after AddGroup returns, so the role and member steps run only for a group
            ' that now exists.
            Dim successfulGroupAdded As Boolean = False
            Try
                Dim MThServer As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                ' Cleared up front so that a caller sees an empty message when nothing fails.
                exceptionMessage = String.Empty
                Try
                    MThServer = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    MThServer.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.UserGroup)
                    MThServer.Credentials = SiteHelper.Credentials
                    SiteHelper.ApplySoapAuthentication(MThServer, SiteUrl)
                    MThServer.AddGroup(group.LoginName, title, description, ownerLoginName, group.Email)
                    successfulGroupAdded = True
                Catch spExp As System.Web.Services.Protocols.SoapException
                    ' For a SOAP fault the server's detail text is logged instead of the generic
                    ' exception message.
                    exceptionMessage = String.Concat(Resources2.MessageStrings.Web006(), group.LoginName, Resources2.MessageStrings.Web007(), spExp.Detail.InnerText)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.Web008(), exceptionMessage)
                Catch exp As Exception
                    exceptionMessage = String.Concat(Resources2.MessageStrings.Web006(), group.LoginName, Resources2.MessageStrings.Web007(), exp.Message)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.Web008(), exceptionMessage)
                Finally
                    ' The nested Try keeps the proxy alive for the follow-up steps and still
                    ' disposes it if one of them throws; such an exception reaches the outer
                    ' Catch, and the method still returns True because the flag is already set.
                    Try
                    If successfulGroupAdded Then
                        If Version.VersionFamily >= 2 Then
                            ' The new group is read back to get its Id, which is a string and goes
                            ' through Integer.Parse, so a non-numeric Id throws into the outer
                            ' Catch.
                            Dim revisedGroup As SecurityGroup2 = SiteHelper.ModernCollector.GetGroupInfo(Me, group.LoginName)
                            If Not revisedGroup Is Nothing Then
                                Dim prpsProperties As New Dictionary(Of String, String)
                                prpsProperties = ReadPropertiesById(Integer.Parse(revisedGroup.Id))
                                ' Every key read below must exist in the dictionary and convert
                                ' with CInt or CBool; a missing key or a bad value throws and
                                ' skips the record.
                                If prpsProperties IsNot Nothing AndAlso prpsProperties.Count > 0 Then
                                    AppendXmlRecord(CInt(prpsProperties(Resources2.MessageStrings.IdKey())), prpsProperties(Resources2.MessageStrings.NameKey()), prpsProperties(Resources2.MessageStrings.DescriptionKey()), prpsProperties(Resources2.MessageStrings.OwnerKey()), CInt(prpsProperties(Resources2.MessageStrings.PermissionLevelKey())), CInt(prpsProperties(Resources2.MessageStrings.UserTypeKey())), CBool(prpsProperties(Resources2.MessageStrings.IsOwnerAGroupKey())), prpsProperties(Resources2.MessageStrings.GroupSubMailAddressKey()), CBool(prpsProperties(Resources2.MessageStrings.AllowRequestToJoinLeaveKey())), prpsProperties(Resources2.MessageStrings.AutoAcceptRequestToJoinLeaveKey()))
                                End If
                            End If
                        End If
                        If copyRoles Then
                            ' The still-open proxy is passed in, so AddGroupToRoles reuses it and
                            ' leaves its disposal to the Finally below.
                            AddGroupToRoles(group.Roles, group.LoginName, MThServer)
                        End If
                        ' Members are added whether or not roles were copied; exceptionMessage
                        ' ends up holding the last member failure, if there was one.
                        AddUsersToGroup(group.Members, userMappings, group.LoginName, MThServer, exceptionMessage)
                    End If
                    Finally
                    If Not MThServer Is Nothing Then
                        MThServer.Dispose()
                        MThServer = Nothing
                    End If
                    End Try
                End Try
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.Web019(), Resources2.MessageStrings.Web008(), exp.Message)
            End Try
            Return successfulGroupAdded
        End Function

        ''' <summary>
        ''' Returns True only when UpdateGroupInfo returned; a failure fills exceptionMessage and is
        ''' logged.
        ''' </summary>
        Public Function UpdateGroup(ByVal groupTitle As String, ByVal ownerIdentifier As String, ByVal ownerType As String, ByVal description As String, ByRef exceptionMessage As String) As Boolean
            Dim successful As Boolean = False
            Try
                Dim UserGroupObj As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                exceptionMessage = String.Empty
                Try
                    UserGroupObj = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    UserGroupObj.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.UserGroup)
                    UserGroupObj.Credentials = SiteHelper.Credentials
                    SiteHelper.ApplySoapAuthentication(UserGroupObj, SiteUrl)
                    ' groupTitle is passed as both the current and the new name, so the group
                    ' keeps its name and only the owner and description are sent.
                    UserGroupObj.UpdateGroupInfo(groupTitle, groupTitle, ownerIdentifier, ownerType, description)
                    successful = True
                Catch ex As Exception
                    exceptionMessage = String.Concat(Resources2.MessageStrings.GroupOperationFailure(), groupTitle, Resources2.MessageStrings.Web007(), ex.Message)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.UpdateGroupInfoFailureTitle(), exceptionMessage)
                Finally
                    If Not UserGroupObj Is Nothing Then
                        UserGroupObj.Dispose()
                        UserGroupObj = Nothing
                    End If
                End Try
            Catch exp As Exception
                ' The inner Catch handles every exception from the call, so this one only sees
                ' exceptions raised by the failure handling or by disposal.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.Web019(), Resources2.MessageStrings.UpdateGroupInfoFailureTitle(), exp.Message)
            End Try
            Return successful
        End Function

        ''' <summary>
        ''' Binds the group to each role of the source collection that also exists, visible, on this
        ''' web. Pass Nothing for Web to have a proxy created and disposed here.
        ''' </summary>
        Public Sub AddGroupToRoles(ByVal roles As RoleDefinitionCollection2, ByVal groupName As String, ByVal Web As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup, Optional ByRef exceptionMessage As String = "")
            Dim ownsProxy As Boolean = False
            Try
                If Web Is Nothing Then
                    Web = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    ownsProxy = True
                    Dim webApplicationUri As String = SiteUrl
                    ' When a root web with a parent exists and this web is not visible, the
                    ' service URL is built from the parent of the root web instead of SiteUrl.
                    If RootWeb IsNot Nothing AndAlso Not IsVisible AndAlso RootWeb.ParentWeb IsNot Nothing Then
                        webApplicationUri = RootWeb.ParentWeb.SiteUrl
                    End If
                    Web.Url = SharePointConnection.BuildServiceUrl(webApplicationUri, SharePointConnection.ManagementType.UserGroup)
                    Web.Credentials = SiteHelper.Credentials
                    SiteHelper.ApplySoapAuthentication(Web, webApplicationUri)
                End If

                For Each oRole As RoleDefinitionItem In roles
                    Try
                        ' Roles are matched by name against this web's role definitions; for
                        ' example, if the source has roles A and B but this web has no B, only A
                        ' is bound and B is logged as unavailable.
                        Dim myRole As RoleDefinitionItem = WebInfo(oRole.Name)
                        If myRole IsNot Nothing AndAlso Not myRole.Hidden Then
                            Web.AddGroupToRole(oRole.Name, groupName)
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.UserGroupLogSource(), Resources2.MessageStrings.AddGroupToRoleFailureTitle(), groupName, Resources2.MessageStrings.AddGroupToRoleFailureCause1())
                        End If
                    Catch ex As Exception
                        ' Each failed role overwrites exceptionMessage, so the caller sees only
                        ' the last failure.
                        exceptionMessage = String.Concat(Resources2.MessageStrings.AssignmentFailure(), groupName, Resources2.MessageStrings.AddGroupToRoleFailureCause2(), oRole.Name, Resources2.MessageStrings.RoleAssignmentFailureSuffix())
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.UserGroupLogSource(), Resources2.MessageStrings.AddGroupToRoleFailureTitle(), exceptionMessage, ex.Message)
                    End Try
                Next
            Catch ex As Exception
                exceptionMessage = String.Concat(Resources2.MessageStrings.AssignmentFailure(), groupName, Resources2.MessageStrings.Web004())
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.UserGroupLogSource(), Resources2.MessageStrings.AddGroupToRoleFailureTitle(), exceptionMessage, ex.Message)
            Finally
                ' Only a proxy created inside this method is disposed; a proxy supplied by the
                ' caller is left to the caller.
                If ownsProxy AndAlso Not Web Is Nothing Then
                    Web.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' SOAP version: adds each source user to the named group after applying the login
        ''' mappings, and logs and skips users that can't be resolved or added.
        ''' </summary>
        Public Sub AddUsersToGroup(ByVal users As List(Of SiteUser), ByVal userMappings As List(Of NameValuePair), ByVal groupName As String, ByVal Web As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup, Optional ByRef exceptionMessage As String = "")
            Dim ownsProxy As Boolean = False
            Try
                If Web Is Nothing Then
                    Web = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    ownsProxy = True
                    Web.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.UserGroup)
                    Web.Credentials = SiteHelper.Credentials
                    SiteHelper.ApplySoapAuthentication(Web, SiteUrl)
                End If

                For Each oUser As SiteUser In users
                    Try
                        Dim userLoginNames As String = oUser.LoginName
                        ' A mapping whose Name equals the user's login (case-insensitive under
                        ' Option Compare Text) replaces the login with its Value, and only the
                        ' first match counts; for example, login "x" with a mapping Name "X",
                        ' Value "y" is added as "y", while an unmapped login is used unchanged.
                        Dim mappedUsers = From mapping In userMappings Where mapping.Name = oUser.LoginName Select mapping
                        If mappedUsers.Count > 0 Then
                            Dim newMapping As NameValuePair = mappedUsers.First
                            userLoginNames = newMapping.Value
                        End If
                        ' Lookup order: the FindGroup result with its title, login, email and
                        ' description first, then FindPrincipal2 with an empty description, and
                        ' otherwise a logged failure for this user only.
                        Dim prToBeAdded As SiteUser = FindGroup(userLoginNames)
                        If Not prToBeAdded Is Nothing Then

                            Web.AddUserToGroup(groupName, prToBeAdded.Title, prToBeAdded.LoginName, prToBeAdded.Email, prToBeAdded.Description)
                        Else
                            Dim pr As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo = FindPrincipal2(userLoginNames)
                            If Not pr Is Nothing Then
                                Web.AddUserToGroup(groupName, pr.DisplayName, pr.AccountName, pr.Email, "")
                            Else
                                exceptionMessage = String.Concat(oUser.Title, Resources2.MessageStrings.AddUserFailureEx3())
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.AddUserFailureTitle(), exceptionMessage)
                            End If
                        End If

                    Catch spe As System.Web.Services.Protocols.SoapException
                        exceptionMessage = String.Concat(Resources2.MessageStrings.AssignmentFailure(), groupName, Resources2.MessageStrings.Web004())
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.AddUserFailureTitle(), exceptionMessage, spe.Detail.InnerText)
                    Catch ex As Exception
                        exceptionMessage = String.Concat(Resources2.MessageStrings.AssignmentFailure(), groupName, Resources2.MessageStrings.Web004())
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.AddUserFailureTitle(), exceptionMessage, ex.Message)
                    End Try
                Next
            Catch exp As Exception
                exceptionMessage = String.Concat(Resources2.MessageStrings.AssignmentFailure(), groupName, Resources2.MessageStrings.Web004())
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.AddUserFailureTitle(), exceptionMessage, exp.Message)
            Finally
                ' Disposes the proxy only if this method created it, as in AddGroupToRoles.
                If ownsProxy AndAlso Not Web Is Nothing Then
                    Web.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Client object model version: it does nothing at all unless VersionFamily is 2 or higher.
        ''' </summary>
        Public Sub AddUsersToGroup(ByVal users As List(Of SiteUser), ByVal userMappings As List(Of NameValuePair), ByVal group As Microsoft.SharePoint.Client.Group, ByVal clientContext As Microsoft.SharePoint.Client.ClientContext, Optional ByRef exceptionMessage As String = "")
            If Version.VersionFamily >= 2 Then
                Try
                    For Each _User As SiteUser In users
                        Try
                            Dim userLoginNames As String = _User.LoginName
                            Dim mappedUsers = From mapping In userMappings Where mapping.Name = _User.LoginName Select mapping
                            If mappedUsers.Count > 0 Then
                                Dim newMapping As NameValuePair = mappedUsers.First
                                userLoginNames = newMapping.Value
                            End If
                            ' EnsureUser is resolved together with the add in the single
                            ' ExecuteQuery below, so a login that can't be resolved fails there
                            ' and is logged by the Catch for that user.
                            Dim user As Microsoft.SharePoint.Client.User = clientContext.Web.EnsureUser(userLoginNames)
                            If Not user Is Nothing Then
                                Dim Str As String = group.LoginName
                                ' The target group is looked up by name in SiteGroups from
                                ' group.LoginName, not taken from the passed Group object.
                                clientContext.Web.SiteGroups.GetByName(Str).Users.AddUser(user)
                                clientContext.ExecuteQuery()
                            Else

                                exceptionMessage = String.Concat(_User.Title, Resources2.MessageStrings.AddUserFailureEx3())
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.AddSiteUserFailureTitle(), exceptionMessage)
                            End If

                        Catch ex As Exception
                            exceptionMessage = String.Concat(Resources2.MessageStrings.AssignmentFailure(), group.LoginName, Resources2.MessageStrings.Web004())
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.AddSiteUserFailureTitle(), exceptionMessage, ex.Message)
                        End Try
                    Next

                Catch exp As Exception
                    ' exceptionMessage here still holds the last per-user failure, if any, and is
                    ' logged together with the outer exception.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.CreateBindingFailure(), exceptionMessage, exp.Message)
                End Try
            End If
        End Sub

#Region " DD :: Remove Group From Sharepoint Site DD "
        ''' <summary>
        ''' Returns True once RemoveGroup has returned, even if the FindUsers call that follows
        ''' throws, because the flag is already set by then.
        ''' </summary>
        Public Function DeleteGroup(ByVal groupLoginName As String) As Boolean

            Dim successfulGroupDeleted As Boolean = False
            Try
                Dim MThServer As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                Dim exceptionMessage As String = String.Empty
                Try
                    MThServer = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    MThServer.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.UserGroup)
                    MThServer.Credentials = SiteHelper.Credentials
                    SiteHelper.ApplySoapAuthentication(MThServer, SiteUrl)
                    MThServer.RemoveGroup(groupLoginName)
                    successfulGroupDeleted = True
                    Dim propertiesList As Dictionary(Of String, String)
                    ' FindUsers runs only after a successful removal; an exception from it is
                    ' logged by the Catch below.
                    propertiesList = FindUsers(groupLoginName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.Automatic, True)
                Catch ex As Exception
                    exceptionMessage = String.Concat(Resources2.MessageStrings.GroupOperationFailure(), groupLoginName, Resources2.MessageStrings.Web004())
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.ForcefulGroupAddFailureTitle(), exceptionMessage, ex.Message)
                Finally
                    If Not MThServer Is Nothing Then
                        MThServer.Dispose()
                        MThServer = Nothing
                    End If
                End Try
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.RequestLogSource(), Resources2.MessageStrings.UpdateGroupInfo(), exp.Message)
            End Try
            Return successfulGroupDeleted
        End Function
#End Region

        ''' <summary>
        ''' Empties a group of all its users and, when forceDeleteGroup is set, removes its role
        ''' bindings. Only a SOAP fault returns False; any other exception propagates to the caller
        ''' after the proxy is disposed.
        ''' </summary>
        Public Function RemoveGroupMembership(ByVal groupName As String, ByVal forceDeleteGroup As Boolean) As Boolean
            Dim Web As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
            Dim group As XmlElement = Nothing
            Dim returnValue As Boolean = True
            Try
                Dim webApplicationUri As String = SiteUrl
                ' Unlike AddGroupToRoles, visibility is not checked here: whenever the root web
                ' has a parent, the service URL comes from that parent.
                If RootWeb IsNot Nothing AndAlso RootWeb.ParentWeb IsNot Nothing Then
                    webApplicationUri = RootWeb.ParentWeb.SiteUrl
                End If
                Web = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                Web.Url = SharePointConnection.BuildServiceUrl(webApplicationUri, SharePointConnection.ManagementType.UserGroup)
                Web.Credentials = SiteHelper.Credentials
                SiteHelper.ApplySoapAuthentication(Web, webApplicationUri)

                ' All current members are fetched and the first child of the result is passed
                ' back, so a single call removes the whole member collection.
                Dim usersFromWeb As XmlNode = Web.GetUserCollectionFromGroup(groupName)

                Web.RemoveUserCollectionFromGroup(groupName, usersFromWeb.FirstChild)

                Try
                    If forceDeleteGroup Then
                        ' Each role node under the first child of the group's role collection is
                        ' unbound by its name attribute; any failure ends the loop, and the Catch
                        ' below swallows it.
                        For Each roleDefinitionGroupNode As XmlNode In Web.GetRoleCollectionFromGroup(groupName).FirstChild.ChildNodes
                            Web.RemoveGroupFromRole(roleDefinitionGroupNode.Attributes(Resources2.MessageStrings.NameKey()).Value, groupName)
                        Next
                    End If


                Catch moreEX As Exception
                    'while deleting the group form the site collection or site settings by default permissions were assigned to the group.
                    'this permissions throws the error saying group is not available or group level not available
                End Try
                ' Reached even if role removal failed partway, because that failure is
                ' deliberately ignored.
                returnValue = True

            Catch ex As System.Web.Services.Protocols.SoapException
                returnValue = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.PeopleLogSource(), Resources2.MessageStrings.Web009(), ex.Detail.InnerText)
            Finally
                If Not Web Is Nothing Then
                    Web.Dispose()
                    Web = Nothing
                End If
            End Try
            Return returnValue
        End Function

    End Class
End Namespace
