Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Represents a collection of SPMember Objects.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Class SPMemberCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Shared with subclasses. SPGroupCollection reads the request manager and URL from it.
        ''' </summary>
        Protected _web As SPWeb = Nothing

        Friend Sub New(ByVal web As SPWeb)
            _web = web
        End Sub

        ''' <summary>
        ''' Protected Friend, so only subclasses and this assembly change the list. No duplicate
        ''' check.
        ''' </summary>
        Protected Friend Sub Add(ByVal member As SPMember)
            MyBase.InnerList.Add(member)
        End Sub

        Protected Friend Sub Remove(ByVal member As SPMember)
            ' ArrayList.Remove compares with Equals and removes only the first match. A member not
            ' in the list is ignored.
            MyBase.InnerList.Remove(member)
        End Sub
    End Class

    ''' <summary>
    ''' Represents common properties for Users and Groups in a SharePoint web site.
    ''' </summary>
    Public Class SPPrincipal
        Inherits SPMember

        Private _name As String
        ''' <summary>
        ''' Separate from SPMemberCollection._web. Each principal keeps its own reference to its
        ''' owning web.
        ''' </summary>
        Private _web As SPWeb

        ''' <summary>
        ''' id goes to SPMember, while name and web are kept here.
        ''' </summary>
        Friend Sub New(ByVal name As String, ByVal id As Integer, ByVal web As SPWeb)
            MyBase.New(id)
            _name = name
            _web = web
        End Sub

        ''' <summary>
        ''' Gets the name of the user or group name depending on the type of the principal.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' Represents the web which owns this member.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Web() As SPWeb
            Get
                Return _web
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Represents a each Site User in the site collection of the web application for SharePoint.
    ''' </summary>
    Public Class SPUser
        Inherits SPPrincipal

        Private _loginName As String
        Private _email As String
        Private _notes As String
        Private _isSiteAdmin As Boolean
        Private _isDomainGroup As Boolean

        '''<exclude/>
        Friend Sub New(ByVal web As SPWeb, ByVal user As Pelvera.SharePoint.Remoting.Schema.XUser)
            ' user must be non-null. Name and id go to SPPrincipal before the remaining fields are
            ' copied.
            MyBase.New(user.Name, user.Id, web)
            _loginName = user.LoginName
            _email = user.Email
            _notes = user.Notes
            ' Copied once from the XUser record. Later changes on the server do not show here.
            _isDomainGroup = user.IsDomainGroup
            _isSiteAdmin = user.IsSiteAdmin
        End Sub

        ''' <summary>
        ''' Represents the identity of the user. (Like: domain\login_name)
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property LoginName() As String
            Get
                Return _loginName
            End Get
        End Property

        ''' <summary>
        ''' Indicates the Email Address of the User.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Email() As String
            Get
                Return _email
            End Get
        End Property

        ''' <summary>
        ''' Stores additional information about the User.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Notes() As String
            Get
                Return _notes
            End Get
        End Property

        ''' <summary>
        ''' Represents the SiteAdministration Rights of the User.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property IsSiteAdmin() As Boolean
            Get
                Return _isSiteAdmin
            End Get
        End Property

        ''' <summary>
        ''' Represents the whether the User is DomainGroup User.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDomainGroup() As Boolean
            Get
                Return _isDomainGroup
            End Get
        End Property

    End Class

End Namespace
