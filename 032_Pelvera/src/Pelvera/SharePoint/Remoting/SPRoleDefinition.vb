#Region "Imports"

Imports System
Imports System.Collections.Generic
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Microsoft.SharePoint.Client

#End Region

Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Represents a SharePoint Role 
    ''' </summary>
    Public Class SPRoleDefinition

#Region "Private members"

        Private _containingWeb As SPWeb = Nothing
        Private _ID As String = Nothing
        Private _name As String = Nothing
        Private _description As String = Nothing
        Private _permission As SPBasePermission = SPBasePermission.EmptyMask
        Private _perm As String = Nothing
        Private _rights As SPRights = SPRights.EmptyMask
        Private _type As SPRoleType = SPRoleType.None
        Private _hidden As Boolean = False
        ''' <summary>
        ''' Filled only by the request-result constructor. The XML and CSOM constructors leave it
        ''' Nothing.
        ''' </summary>
        Private _roleDefinitionMembers As List(Of Pelvera.SharePoint.Remoting.RequestManagement.MemberCollectRequestResult)
        Private _isuserlogin As Boolean = False

        Private _csomBasePermissions As Microsoft.SharePoint.Client.BasePermissions = Nothing

#End Region

#Region "Properties"

        ''' <summary>
        ''' Gets the ID of this role. This is valid only for SharePoint 2003.
        ''' </summary>
        Public ReadOnly Property ID() As String
            Get
                Return _ID
            End Get
        End Property

        ''' <summary>
        ''' Gets the name of this role
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' Gets the description of this role
        ''' </summary>
        Public ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        ''' <summary>
        ''' Gets the rights defined for this role
        ''' </summary>
        Public ReadOnly Property Rights() As SPRights
            Get
                Return _rights
            End Get
        End Property

        ''' <summary>
        ''' Gets the type of this role (Administrator, Guest, Contributor, Reader, WebDesigner or None)
        ''' </summary>
        Public ReadOnly Property RoleType() As SPRoleType
            Get
                Return _type
            End Get
        End Property

        ''' <summary>
        ''' Gets the web site instance which defines this role
        ''' </summary>
        Public ReadOnly Property ParentWeb() As SPWeb
            Get
                Return _containingWeb
            End Get
        End Property

        ''' <summary>
        ''' Gets the base permissions of this role
        ''' </summary>
        Public ReadOnly Property BasePermissions() As SPBasePermission
            Get
                Return _permission
            End Get
        End Property

        ''' <summary>
        ''' Gets the GUID that uniquely represents the permission block
        ''' </summary>
        Public ReadOnly Property PermissionMaskId() As String
            Get
                Return _perm
            End Get
        End Property

        ''' <summary>
        ''' Gets a value that specifies if this role is not to be shown in the user-interface
        ''' </summary>
        ''' <remarks>valid only in SharePoint 2007 and above</remarks>
        Public ReadOnly Property Hidden() As Boolean
            Get
                Return Me._hidden
            End Get
        End Property

        Public ReadOnly Property RoleDefinitionMembers() As List(Of Pelvera.SharePoint.Remoting.RequestManagement.MemberCollectRequestResult)
            Get
                Return _roleDefinitionMembers
            End Get
        End Property

        Public ReadOnly Property IsUserLogin() As Boolean
            Get
                Return _isuserlogin
            End Get
        End Property

        Public ReadOnly Property BasePermissionsCSOM() As Microsoft.SharePoint.Client.BasePermissions
            Get
                Return Me._csomBasePermissions
            End Get
        End Property

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Creates an instance of RoleDefinition from a role definition request result
        ''' </summary>
        ''' <param name="webSite">web site instance which owns the role specified by <paramref name="value"/></param>
        ''' <param name="value">request result that contains the role definition</param>
        Friend Sub New(ByVal webSite As SPWeb, ByVal value As RoleDefinitionRequestResult)
            Me._containingWeb = webSite
            Me._ID = CStr(value.MemberID)
            Me._name = value.RoleName
            Me._type = value.RoleType
            Me._rights = value.Rights
            Me._permission = value.Permissions
            Me._description = value.Description
            ' The list must exist before GetRoleMembers runs, because members are appended to it.
            ' _ID, _name and _isuserlogin must also be set before that call.
            Me._roleDefinitionMembers = New List(Of MemberCollectRequestResult)
            Me._isuserlogin = value.IsUserLogin
            ' On SharePoint 2003 the members are collected during construction, outside portal
            ' subsites. This sends one request per role while the roles are being collected.
            If Me._containingWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                If Not Me._containingWeb.IsPortalSubsite Then
                    Me.GetRoleMembers()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Creates an instance of RoleDefinition reading a xml document
        ''' </summary>
        ''' <param name="webSite">web site instance which owns the role specified by <paramref name="value"/></param>
        ''' <param name="value">XmlNode that contains RoleDefinition records</param>
        Friend Sub New(ByVal webSite As SPWeb, ByVal value As XmlNode, Optional ByVal soapslData As Boolean = False)
            Me._containingWeb = webSite

            ' Name, ID, Type and Description are required attributes. If any is missing, a
            ' NullReferenceException is thrown.
            Me._name = value.Attributes("Name").Value
            Me._ID = value.Attributes("ID").Value
            Me._type = Me.GetRoleType(value.Attributes("Type").Value)
            Me._description = value.Attributes("Description").Value
            If Not (value.Attributes("Hidden") Is Nothing) Then
                ' Hidden is optional and defaults to False. Boolean.Parse accepts only "True" or
                ' "False" in any case and throws on any other text.
                Me._hidden = Boolean.Parse(value.Attributes("Hidden").Value)
            End If
            ' SharePoint 2003 data carries no base permissions, so _permission stays EmptyMask and
            ' _perm stays Nothing.
            If Me._containingWeb.Version.Family > SPVersionFamily.SharePoint2003 Then
                If soapslData Then
                    ' This data gives the permissions as enum names. A failed parse sets
                    ' _permission to the enum's zero value and leaves _perm as Nothing.
                    [Enum].TryParse(Of SPBasePermission)(value.Attributes("BasePermissions").Value, True, _permission)
                Else
                    ' The numeric mask is kept twice: once converted with CULng, which throws on
                    ' text that is not an unsigned number or is out of range, and once as the raw
                    ' text.
                    Me._permission = CULng(value.Attributes("BasePermissions").Value)
                    Me._perm = value.Attributes("BasePermissions").Value.ToString()
                End If
            End If
        End Sub

        ''' <summary>
        ''' The CSOM properties read here must already be loaded on value, or the client object
        ''' model throws. The permissions are available only through BasePermissionsCSOM;
        ''' _permission stays EmptyMask.
        ''' </summary>
        Friend Sub New(ByVal webSite As SPWeb, ByVal value As Microsoft.SharePoint.Client.RoleDefinition)
            Me._csomBasePermissions = value.BasePermissions
            Me._containingWeb = webSite
            Me._name = value.Name
            Me._ID = value.Id
            Me._description = value.Description
            Me._hidden = value.Hidden
            ' The enum name is matched by GetRoleType, so any kind without a case there becomes
            ' None.
            Me._type = GetRoleType(value.RoleTypeKind.ToString)
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Accepts either the role name or its numeric code, matched exactly and case-sensitively.
        ''' For example, "5" and "Administrator" both give Administrator, while "administrator"
        ''' gives None.
        ''' </summary>
        Public Function GetRoleType(ByVal roleType As String) As SPRoleType
            Select Case roleType
                Case "Administrator", "5"
                    Return SPRoleType.Administrator
                Case "WebDesigner", "4"
                    Return SPRoleType.WebDesigner
                Case "Guest", "1"
                    Return SPRoleType.Guest
                Case "Reader", "2"
                    Return SPRoleType.Reader
                Case "Contributor", "3"
                    Return SPRoleType.Contributor
                Case Else
                    Return SPRoleType.None
            End Select
        End Function

        ''' <summary>
        ''' Gets members of this role
        ''' <para>[This Function returns no value; instead, it collects the members into SPRoleDefinition RoleDefinitionMembers property.]</para>
        ''' </summary>
        Private Sub GetRoleMembers()
            Dim collectPermission As SPPermissionFor2003 = Nothing
            Try
                ' A Nothing name compares equal to String.Empty in Visual Basic, so both skip
                ' collection.
                If Me._name <> String.Empty Then
                    If Me._isuserlogin Then
                        ' A user-login role stands for a single user, so it is added as its own
                        ' member without a request. CInt throws on a non-numeric ID; the error is
                        ' caught below and only logged.
                        Dim roleMember As New MemberCollectRequestResult(CInt(Me._ID), Me._name, MemberCollectRequestResult.MemberType.User)
                        Me.AddMembers(roleMember)
                    Else
                        collectPermission = New SPPermissionFor2003(Me._containingWeb.Url, Me._containingWeb, Me)
                        ' The members are returned through SPPermissionFor2003.OnCollect, which
                        ' passes each one to AddMembers on this instance.
                        Me.ParentWeb.RequestManager.SendRequest(RequestType.CollectMember, collectPermission, True, "")
                    End If
                End If

            Catch requestException As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPRoleDefinition", "GetRoleMembers", requestException.Message)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' This method collects the role member into RoleMember collection
        ''' </summary>
        ''' <param name="member">Role member to be added into the collection</param>
        Public Sub AddMembers(ByVal member As MemberCollectRequestResult)
            Try
                ' When the list was never created, this throws; the error is only logged and the
                ' member is dropped.
                Me._roleDefinitionMembers.Add(member)
            Catch requestException As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPRoleDefinition", "AddMembers", requestException.Message)
            End Try
        End Sub

#End Region

    End Class
End Namespace
