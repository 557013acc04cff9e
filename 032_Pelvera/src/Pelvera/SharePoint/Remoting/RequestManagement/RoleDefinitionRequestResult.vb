Imports Microsoft.SharePoint.Client

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    ''' <summary>
    ''' Represents the class which indicates the role definition information.
    ''' </summary>
    Public Class RoleDefinitionRequestResult
        Inherits RequestResult

        Private _id As Long = 0
        ''' <summary>
        ''' The permissions are held as ULong and cast back to SPBasePermission in the getter, so
        ''' the public type stays the enum.
        ''' </summary>
        Private _permissions As ULong = 0
        Private _rights As SPRights = SPRights.EmptyMask
        Private _name As String = Nothing
        Private _description As String = Nothing
        Private _roleType As SPRoleType = SPRoleType.None
        ''' <summary>
        ''' The constructor does not set this flag, so it stays False until the public setter
        ''' changes it.
        ''' </summary>
        Private _isUserLogin As Boolean = False

        ''' <summary>
        ''' memberId is exposed through MemberID. The result keeps the name, description, type and
        ''' masks as given, without checking them.
        ''' </summary>
        Public Sub New(ByVal memberId As Long, ByVal rolename As String, ByVal description As String, ByVal roleType As SPRoleType, ByVal permissions As SPBasePermission, ByVal rights As SPRights)
            MyBase.New(RequestResultType.ObjectItem)
            _id = memberId
            _name = rolename
            _description = description
            _roleType = roleType
            _permissions = permissions
            _rights = rights
        End Sub

        ''' <summary>
        ''' Gets the role type.
        ''' </summary>
        Public ReadOnly Property RoleType() As SPRoleType
            Get
                Return _roleType
            End Get
        End Property

        ''' <summary>
        ''' Gets the member ID.
        ''' </summary>
        Public ReadOnly Property MemberID() As Long
            Get
                Return _id
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the permissions meant for the role.
        ''' </summary>
        Public Property Permissions() As SPBasePermission
            Get
                Return CType(_permissions, SPBasePermission)
            End Get
            Friend Set(value As SPBasePermission)
                _permissions = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the rights allowed for the role.
        ''' </summary>
        Public Property Rights() As SPRights
            Get
                Return _rights
            End Get
            Friend Set(ByVal value As SPRights)
                _rights = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the role name.
        ''' </summary>
        Public ReadOnly Property RoleName() As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' Gets the description about the role.
        ''' </summary>
        Public ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets a value indicating whether this role is tied with user account.
        ''' </summary>
        Public Property IsUserLogin() As Boolean
            Get
                Return _isUserLogin
            End Get
            Set(ByVal value As Boolean)
                _isUserLogin = value
            End Set
        End Property

    End Class

End Namespace
