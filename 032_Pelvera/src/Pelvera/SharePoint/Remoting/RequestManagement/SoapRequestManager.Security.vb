' These members manage SharePoint security over its UserGroup and Permissions SOAP services:
' creating, updating and removing role definitions, reading role and permission collections,
' adding users to a group or role, creating groups and adding a group to a role. Each method
' builds a fresh service proxy, points it at the management URL that
' HttpRequestManager.GetManagementUrl derives from webUrl for that service, gives it the class's
' Credentials and passes it to httpManager.AssociateCredentialConfiguration before making its
' call. A SoapException is logged and rethrown as a RemotingException, while other exceptions pass
' through unchanged. The proxy is disposed in Finally, so no proxy outlives a call and only
' Credentials and httpManager are shared between calls.
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Pelvera.Windows.Application.Data
Imports Pelvera.SharePoint.Remoting.UserGroupManagement
Imports Pelvera.SharePoint.Remoting.PermissionManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Class SoapRequestManager

        ''' <summary>
        ''' Creates the role only when GetRoleInfo yields nothing. An existing role is left
        ''' untouched, so description and permissionMask are not applied to it.
        ''' </summary>
        Friend Sub AddRoleDefinition(ByVal webUrl As String, ByVal roleName As String, ByVal description As String, ByVal permissionMask As UInt64)
            ' Declared before Try so that Finally can test and dispose it. If the constructor
            ' throws, it stays Nothing and disposal is skipped.
            Dim userGroupService As UserGroup = Nothing
            Dim roleElement As XmlElement = Nothing
            Dim permissionElement As XmlElement = Nothing
            Dim roleInfo As XmlNode = Nothing
            Try
                userGroupService = New UserGroup()
                ' The Url, Credentials and credential association are all set before the first
                ' service call. Every method in this class repeats the same three steps in the
                ' same order.
                userGroupService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                userGroupService.Credentials = Credentials
                httpManager.AssociateCredentialConfiguration(userGroupService, webUrl)
                Try
                    ' A non-Nothing node means the role already exists, and the add below is
                    ' skipped.
                    roleInfo = userGroupService.GetRoleInfo(roleName)
                Catch exception As Exception
                    ' Any lookup failure is treated as "role absent" and logged, and the add is
                    ' still attempted.
                    roleInfo = Nothing
                    ' This handler catches every exception type, SoapException included. The outer
                    ' SoapException handler therefore sees only faults from setup or from
                    ' AddRoleDef.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.Security", "AddRoleDefinition", roleName, exception.Message)
                End Try
                If (roleInfo Is Nothing) Then
                    ' For example, if GetRoleInfo faults because the role name is unknown,
                    ' roleInfo is Nothing and the role is created with the given mask. If
                    ' AddRoleDef itself faults, the outer handler wraps that fault.
                    userGroupService.AddRoleDef(roleName, description, permissionMask)
                End If
            Catch exception2 As SoapException
                ' A SOAP fault's Detail element usually holds the server's own message, so its
                ' InnerText is preferred. Message is used only when Detail is Nothing, and the
                ' same text goes to both the log and the thrown exception.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "AddRoleDefinition", roleName, If(exception2.Detail IsNot Nothing, exception2.Detail.InnerText, exception2.Message))
                ' Only the text is carried over. The SoapException is not attached to the
                ' RemotingException, so callers catch RemotingException and never SoapException.
                Throw New RemotingException(If(exception2.Detail IsNot Nothing, exception2.Detail.InnerText, exception2.Message))
            Finally
                If (Not userGroupService Is Nothing) Then
                    ' Dispose runs on success, after a wrapped fault and after any exception that
                    ' is not caught here.
                    userGroupService.Dispose()
                    userGroupService = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Removal is by name only with no lookup first, so the service alone decides what happens
        ''' when the role does not exist.
        ''' </summary>
        Friend Sub DeleteRoleDefinition(ByVal webUrl As String, ByVal roleName As String)
            Dim userGroupService As UserGroup = Nothing
            Dim roleElement As XmlElement = Nothing
            Dim permissionElement As XmlElement = Nothing
            Try
                userGroupService = New UserGroup()
                userGroupService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                userGroupService.Credentials = Credentials
                httpManager.AssociateCredentialConfiguration(userGroupService, webUrl)
                ' No role name appears in the log entry below, only the fault text.
                userGroupService.RemoveRole(roleName)
            Catch exception1 As SoapException
                Dim exception As SoapException = exception1
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "DeleteRoleDefinition", If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
                Throw New RemotingException(If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
            Finally
                If (Not userGroupService Is Nothing) Then
                    userGroupService.Dispose()
                    userGroupService = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' oldRoleName selects the role to change; roleName, description and permissionMask are the
        ''' values sent for it.
        ''' </summary>
        Friend Sub UpdateRoleDefinition(ByVal webUrl As String, ByVal oldRoleName As String, ByVal roleName As String, ByVal description As String, ByRef permissionMask As UInt64)
            Dim userGroupService As UserGroup = Nothing
            Dim roleElement As XmlElement = Nothing
            Dim permissionElement As XmlElement = Nothing
            Try
                userGroupService = New UserGroup()
                userGroupService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                userGroupService.Credentials = Credentials
                httpManager.AssociateCredentialConfiguration(userGroupService, webUrl)
                ' The mask is passed through to the service as given and is not assigned in this
                ' method.
                userGroupService.UpdateRoleDefInfo(oldRoleName, roleName, description, permissionMask)
            Catch exception1 As SoapException
                Dim exception As SoapException = exception1
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "UpdateRoleDefinition", If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
                Throw New RemotingException(If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
            Finally
                If (Not userGroupService Is Nothing) Then
                    userGroupService.Dispose()
                    userGroupService = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Returns the service's role XML or throws. The web argument is read for its version, so
        ''' it must not be Nothing; a NullReferenceException from it is not wrapped, though the
        ''' proxy is still disposed.
        ''' </summary>
        Friend Function GetRoleCollection(ByVal webUrl As String, ByVal web As SPWeb) As XmlNode
            Dim userGroupService As UserGroup = Nothing
            Dim roles As XmlNode = Nothing
            Try
                userGroupService = New UserGroup()
                userGroupService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                userGroupService.Credentials = Credentials
                httpManager.AssociateCredentialConfiguration(userGroupService, webUrl)
                ' The web's version, not webUrl, picks the call: the 2003 family uses
                ' GetRoleCollectionFromWeb, every other family GetRolesAndPermissionsForSite.
                If web.Version.Family = SPVersionFamily.SharePoint2003 Then
                    ' The node returned from either call is passed back unchanged, so callers must
                    ' handle both response shapes.
                    roles = userGroupService.GetRoleCollectionFromWeb()
                Else
                    roles = userGroupService.GetRolesAndPermissionsForSite()
                End If
            Catch exception1 As SoapException
                Dim exception As SoapException = exception1
                ' This entry is logged under the "UpdateRoleDefinition" method name, as written.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "UpdateRoleDefinition", If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
                Throw New RemotingException(If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
            Finally
                If (Not userGroupService Is Nothing) Then
                    userGroupService.Dispose()
                    userGroupService = Nothing
                End If
            End Try
            ' Reached only when no exception escaped the Try, so roles holds whatever the chosen
            ' service call returned.
            Return roles
        End Function

        ''' <summary>
        ''' Uses the Permissions service, whose URL comes from the Permission management name rather
        ''' than UserGroup.
        ''' </summary>
        Friend Function GetPermissionCollectionForList(ByVal webUrl As String, ByVal listName As String) As XmlNode
            Dim permissionService As Permissions = Nothing
            Dim permissionCollection As XmlNode = Nothing
            Try
                permissionService = New Permissions()
                permissionService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.Permission)
                permissionService.Credentials = Credentials
                httpManager.AssociateCredentialConfiguration(permissionService, webUrl)
                ' The object type "List" tells the Permissions service that listName names a list.
                permissionCollection = permissionService.GetPermissionCollection(listName, "List")
            Catch exception1 As SoapException
                Dim exception As SoapException = exception1
                ' Neither listName nor webUrl is logged, only the fault text.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetPermissionCollectionForList", If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
                Throw New RemotingException(If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
            Finally
                If (Not permissionService Is Nothing) Then
                    permissionService.Dispose()
                    permissionService = Nothing
                End If
            End Try
            ' The collection is returned as raw XML, and no parsing happens here.
            Return permissionCollection
        End Function

        ''' <summary>
        ''' The descriptor is serialized before any service call. A serialization failure is not a
        ''' SoapException, so it propagates unwrapped after the proxy is disposed.
        ''' </summary>
        Friend Sub AddUserCollection(ByVal webUrl As String, ByVal name As String, ByVal definitionType As SoapRequestManager.DefinitionType, ByVal descriptor As AddUserDescriptor)
            Dim userGroupService As UserGroup = Nothing
            Dim usersElement As XmlElement = Nothing
            Try
                userGroupService = New UserGroup()
                userGroupService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                userGroupService.Credentials = Credentials
                httpManager.AssociateCredentialConfiguration(userGroupService, webUrl)
                ' The descriptor is serialized and only its AddUserDescriptor/Users node is sent.
                usersElement = CType(XmlSerializationManager(Of AddUserDescriptor).GetXmlNode(descriptor, "AddUserDescriptor/Users"), XmlElement)
                ' Any other definitionType sends nothing and returns without error.
                If (definitionType = SoapRequestManager.DefinitionType.SharePointGroup) Then
                    ' For a SharePointGroup, name is read as the group's name; for a
                    ' RoleDefinition below, it is read as the role's name.
                    userGroupService.AddUserCollectionToGroup(name, usersElement)
                ElseIf (definitionType = SoapRequestManager.DefinitionType.RoleDefinition) Then
                    userGroupService.AddUserCollectionToRole(name, usersElement)
                End If
            Catch exception1 As SoapException
                Dim exception As SoapException = exception1
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "AddUserCollection", If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
                Throw New RemotingException(If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
            Finally
                If (Not userGroupService Is Nothing) Then
                    userGroupService.Dispose()
                    userGroupService = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Creates a new group from groupInfo's fields in a single AddGroup call.
        ''' </summary>
        Friend Sub AddGroup(ByVal webUrl As String, ByVal groupInfo As XGroupAdd)
            Dim userGroupService As UserGroup = Nothing
            Dim groupElement As XmlElement = Nothing
            Try
                userGroupService = New UserGroup()
                userGroupService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                userGroupService.Credentials = Credentials
                httpManager.AssociateCredentialConfiguration(userGroupService, webUrl)
                ' OwnerIsUser picks the owner type string, "user" or "group", which tells the
                ' service how to read OwnerId.
                userGroupService.AddGroup(groupInfo.Name, CType(groupInfo.OwnerId, String), CStr(IIf(groupInfo.OwnerIsUser, "user", "group")), groupInfo.DefaultUserLoginName, groupInfo.Description)
            Catch exception1 As SoapException
                Dim exception As SoapException = exception1
                ' Only the fault text is logged, and the group name is not.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "AddGroup", If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
                Throw New RemotingException(If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
            Finally
                If (Not userGroupService Is Nothing) Then
                    userGroupService.Dispose()
                    userGroupService = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' This overload creates no group; it adds an existing group to a role. The service takes
        ''' the role name first, then the group name.
        ''' </summary>
        Friend Sub AddGroup(ByVal webUrl As String, ByVal groupName As String, ByVal roleName As String)
            ' The parameter order (groupName, roleName) differs from the service call's (roleName,
            ' groupName), so callers pass the group first.
            Dim userGroupService As UserGroup = Nothing
            Try
                userGroupService = New UserGroup()
                userGroupService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                userGroupService.Credentials = Credentials
                httpManager.AssociateCredentialConfiguration(userGroupService, webUrl)
                userGroupService.AddGroupToRole(roleName, groupName)
            Catch exception1 As SoapException
                Dim exception As SoapException = exception1
                ' Both names are logged with the fault text, so a failing pair can be identified
                ' from the log alone.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.security", "AddGroup", groupName, roleName, If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
                Throw New RemotingException(If(exception.Detail IsNot Nothing, exception.Detail.InnerText, exception.Message))
            Finally
                If (Not userGroupService Is Nothing) Then
                    userGroupService.Dispose()
                    userGroupService = Nothing
                End If
            End Try
        End Sub

    End Class
End Namespace
