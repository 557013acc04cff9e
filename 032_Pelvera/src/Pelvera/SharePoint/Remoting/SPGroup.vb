#Region "Imports"

Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging

#End Region

Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Represents a SharePoint group
    ''' </summary>
    Public Class SPGroup
        Inherits SPPrincipal

#Region "Private members"

        Private _description As String
        Private _ownerId As Integer
        Private _ownerIsUser As Boolean

#End Region

#Region "Constructor"

        Friend Sub New(ByVal webSite As SPWeb, ByVal group As XGroup)
            ' The group name and ID are passed to SPPrincipal, which supplies Name and Web for the
            ' requests below.
            MyBase.New(group.Name, group.Id, webSite)
            Me._description = group.Description
            Me._ownerId = group.OwnerId
            Me._ownerIsUser = group.OwnerIsUser
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Gets the description of this group
        ''' </summary>
        Public ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        ' The group's name under the name the migrator engine (part 018) reads it.
        Public ReadOnly Property Title() As String
            Get
                Return Name
            End Get
        End Property

        ''' <summary>
        ''' Gets the ID of the owner of this group
        ''' </summary>
        Public ReadOnly Property OwnerID() As Integer
            Get
                Return _ownerId
            End Get
        End Property

        ''' <summary>
        ''' Gets a value that specifies whether the owner of this group is a user
        ''' </summary>
        Public ReadOnly Property OwnerIsUser() As Boolean
            Get
                Return _ownerIsUser
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Adds the given user to this group
        ''' </summary>
        ''' <param name="user">user to add</param>
        Public Sub AddUser(ByVal user As SPUser)
            Dim descriptor As AddUserDescriptor
            Dim soap As SoapRequestManager = Nothing
            Dim webUrl As String = String.Empty
            descriptor = Nothing
            ' A Nothing user is ignored. A failed request is logged and passed on to the caller.
            If Not user Is Nothing Then
                Try
                    soap = Web.RequestManager.Soap
                    webUrl = Web.Url
                    descriptor = New AddUserDescriptor()
                    descriptor.UserInfo.Add(New XUserAdd(user.Name, user.LoginName, user.Email, user.Notes))
                    soap.AddUserCollection(webUrl, Name, SoapRequestManager.DefinitionType.SharePointGroup, descriptor)
                Catch requestException As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPGroup", "AddUser", requestException.Message)
                    Throw
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Adds the given users to this group
        ''' </summary>
        ''' <param name="users">users to add</param>
        Public Sub AddUser(ByVal users As List(Of SPUser))
            Dim descriptor As AddUserDescriptor
            Dim soap As SoapRequestManager = Nothing
            Dim webUrl As String = String.Empty
            descriptor = Nothing
            ' A Nothing or empty list sends no request.
            If Not users Is Nothing AndAlso users.Count > 0 Then
                Try
                    soap = Web.RequestManager.Soap
                    webUrl = Web.Url
                    descriptor = New AddUserDescriptor()
                    For Each user As SPUser In users
                        Try
                            ' A user that cannot be converted is logged and skipped, and the rest
                            ' are still sent.
                            descriptor.UserInfo.Add(New XUserAdd(user.Name, user.LoginName, user.Email, user.Notes))
                        Catch loopException As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPGroup", "AddUser", "In loop", loopException.Message)
                        End Try
                    Next
                    ' All users go in one request, so a server failure adds none of them. If every
                    ' conversion failed, the request is still sent with an empty descriptor.
                    soap.AddUserCollection(webUrl, Name, SoapRequestManager.DefinitionType.SharePointGroup, descriptor)
                Catch requestException As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPGroup", "AddUser", requestException.Message)
                    Throw
                End Try
            End If
        End Sub

        Public Sub RemoveUser(ByVal user As SPUser)
            Throw New ApplicationException("Yet to be implemented")
        End Sub

#End Region

    End Class
End Namespace
