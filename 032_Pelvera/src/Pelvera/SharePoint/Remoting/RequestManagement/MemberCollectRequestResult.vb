Namespace Pelvera.SharePoint.Remoting.RequestManagement

    ''' <summary>
    ''' Represents the class which indicates the collect user information.
    ''' </summary>
    Public Class MemberCollectRequestResult
        Inherits RequestResult

        ''' <summary>
        ''' The explicit values keep each member's integer fixed even if the members are reordered.
        ''' </summary>
        Public Enum MemberType
            User = 0
            SPgroup = 1
            ADGroup = 2
        End Enum

        ''' <summary>
        ''' These defaults apply when the one-argument constructor is used: an empty name and type
        ''' User.
        ''' </summary>
        Private _id As Integer = 0
        Private _userName As String = String.Empty
        Private _type As MemberType = MemberType.User

        ''' <summary>
        ''' Initializes a new instance of <see cref="MemberCollectRequestResult"/>.
        ''' </summary>
        ''' <param name="id">Specifies a member id.</param>
        Public Sub New(ByVal id As Integer)
            ' This is a collection-type result, unlike the field and attachment results. The name
            ' is left empty rather than Nothing.
            MyBase.New(RequestResultType.ObjectCollection)
            Me._id = id
            Me._userName = String.Empty
        End Sub

        Public Sub New(ByVal id As Integer, ByVal name As String, ByVal type As MemberType)
            MyBase.New(RequestResultType.ObjectCollection)
            Me._id = id
            ' name is stored as passed, so UserName can be Nothing if the caller passes Nothing.
            Me._userName = name
            Me._type = type
        End Sub

        ''' <summary>
        ''' Gets the ID.
        ''' </summary>
        Public ReadOnly Property ID() As Integer
            Get
                Return Me._id
            End Get
        End Property

        ''' <summary>
        ''' Gets the user name.
        ''' </summary>
        Public ReadOnly Property UserName() As String
            Get
                Return Me._userName
            End Get
        End Property

        Public ReadOnly Property Type() As MemberType
            Get
                Return Me._type
            End Get
        End Property

    End Class

End Namespace
