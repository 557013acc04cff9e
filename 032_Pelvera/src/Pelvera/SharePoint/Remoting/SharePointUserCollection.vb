' Holds SharePointUser objects for one SPWeb, looks them up by login name or numeric ID, and
' grants or strips a user's roles through the remote UserGroup service. Both service methods pick
' the target URL the same way: the web's own URL, or the permission root's URL when the web
' inherits security. They then build a UserGroup proxy with the web's request-manager credentials,
' call it, and dispose it in Finally. Failures are logged instead of thrown; granting reports
' through errorMessage, removal through its Boolean result.
Imports System.Xml
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.UserGroupManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.PeopleManagement
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting
Public Class SharePointUserCollection
    Inherits CollectionBase
    ''' <summary>
    ''' Supplies the URL, security inheritance and request manager used by the service calls.
    ''' </summary>
    Private web As SPWeb

    Public Sub New(ByVal web As SPWeb)
        Me.web = web
    End Sub
    Public Sub AddToCollection(ByVal user As SharePointUser)
        Me.InnerList.Add(user)
    End Sub
    Public Sub Remove(ByVal user As SharePointUser)
        Me.InnerList.Remove(user)
    End Sub
    Private ReadOnly Property web_() As SPWeb
        Get
            Return web
        End Get
    End Property
    ''' <summary>
    ''' Compares only the text after the last backslash, so LoginName "DOMAIN\jsmith" matches
    ''' "JSMITH" under current-culture, case-insensitive rules. A name with no backslash gives -1 +
    ''' 1 = 0 and is compared whole. Returns the first match, or Nothing when none matches or a
    ''' Nothing LoginName makes the loop throw.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal userName As String) As SharePointUser
        Get
            Try
                Dim user As SharePointUser = Nothing
                For Each usr As SharePointUser In InnerList
                    Dim loginName As String = usr.LoginName
                    loginName = loginName.Substring(loginName.LastIndexOf("\") + 1)
                    If String.Compare(loginName, userName, StringComparison.CurrentCultureIgnoreCase) = 0 Then
                        user = usr
                        Exit For
                    End If
                Next
                Return user
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal id As Integer) As SharePointUser
        Get
            Try
                Dim user As SharePointUser = Nothing
                For Each usr As SharePointUser In InnerList
                    ' The ID string is compared case-sensitively with the decimal text of id, so 7
                    ' matches "7" but not "07".
                    If [String].Compare(usr.ID, CStr(id)) = 0 Then
                        user = usr
                        Exit For
                    End If
                Next
                Return user
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' errorMessage is reset to empty and stays empty on full success; otherwise it holds only the
    ''' most recent failure message.
    ''' </summary>
    Public Sub AddAssociatedRolesToUser(ByVal associatedRoles As SPRoleDefinitionCollection, ByVal pricipal As String, ByRef errorMessage As String)
        Try
            Dim userGroup_ As UserGroup = Nothing
            errorMessage = String.Empty
            Try
                Dim url As String = web.Url
                ' A web that inherits its permissions is managed at its permission root, so
                ' requests go to that URL instead.
                If Not web_.HasUniqueSecurity Then
                    If web_.PermissionRoot IsNot Nothing Then
                        url = web_.PermissionRoot.Url
                    End If
                End If
                userGroup_ = New UserGroup()
                userGroup_.Url = HttpRequestManager.GetManagementUrl(url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                userGroup_.Credentials = web.RequestManager.Credentials
                Me.web.RequestManager.AssociateCredentialConfiguration(userGroup_, url)
                ' If the principal does not resolve, no roles are granted and errorMessage stays
                ' empty.
                Dim info As PrincipalInfo = web.ResolvePrincipalLoginName(pricipal)
                If info IsNot Nothing Then
                    For Each roleDefinition As SPRoleDefinition In associatedRoles
                        Try
                            ' Hidden role definitions are skipped. Each role is tried on its own,
                            ' so one failure does not stop the remaining grants.
                            If roleDefinition.Hidden = False Then
                                userGroup_.AddUserToRole(roleDefinition.Name, info.DisplayName, info.AccountName, info.Email, "")
                            End If
                        Catch ex As Exception
                            errorMessage = "Could not be grant role [" & roleDefinition.Name & "] to the user [" & info.AccountName & "]"
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPGroupUser", "AddAssociatedRolesToUser", errorMessage, ex.Message)
                        End Try
                    Next
                End If
            Catch ex As Exception
                errorMessage = "Could not be grant role  to the user [" & pricipal & "]"
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPGroupUser", "AddAssociatedRolesToUser", errorMessage, ex.Message)
            Finally
                If userGroup_ IsNot Nothing Then
                    userGroup_.Dispose()
                    userGroup_ = Nothing
                End If
            End Try
        Catch ex As Exception
            ' Only reached if logging or disposal inside the inner handler throws; errorMessage is
            ' not changed here.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroup", "AddAssociatedRolesToUser", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when every role removal succeeds.
    ''' </summary>
    Public Function RemoveUserFromWeb(ByVal userLoginName As String) As Boolean
        Dim returnValue As Boolean = False
        Try
            Dim userGroup_ As UserGroup = Nothing
            Dim errorMessage As String = [String].Empty
            Try
                Dim url As String = web.Url
                If Not web_.HasUniqueSecurity Then
                    If web_.PermissionRoot IsNot Nothing Then
                        url = web_.PermissionRoot.Url
                    End If
                End If
                userGroup_ = New UserGroup()
                userGroup_.Url = HttpRequestManager.GetManagementUrl(url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                userGroup_.Credentials = web.RequestManager.Credentials
                Me.web.RequestManager.AssociateCredentialConfiguration(userGroup_, url)
                ' Expects the first child of the response to hold one node per role, each with a
                ' Name attribute. A user with no roles loops zero times and still returns True. A
                ' failure partway through leaves the earlier removals in place and returns False.
                For Each successor As XmlNode In userGroup_.GetRoleCollectionFromUser(userLoginName).FirstChild.ChildNodes
                    userGroup_.RemoveUserFromRole(successor.Attributes("Name").Value, userLoginName)
                Next
                returnValue = True
            Catch ex As Exception
                errorMessage = "Could not update the Group [" & userLoginName & "]"
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserCollection", "RemoveUserFromWeb", errorMessage, ex.Message)
            Finally
                ' Runs on both success and failure, so the proxy is disposed whichever path was
                ' taken.
                If userGroup_ IsNot Nothing Then
                    userGroup_.Dispose()
                    userGroup_ = Nothing
                End If
            End Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserCollection", "RemoveUserFromWeb", ex.Message)
        End Try
        Return returnValue
    End Function
End Class
End Namespace
