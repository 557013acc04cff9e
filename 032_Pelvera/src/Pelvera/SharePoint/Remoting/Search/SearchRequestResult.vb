Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting.Search
    ''' <summary>
    ''' Represents results of search queries.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SearchRequestResult
        Inherits RequestResult

        Private _path As String = String.Empty
        Private _title As String = String.Empty
        ''' <summary>
        ''' The only constructor always overwrites these initial dates, so callers never read the
        ''' Date.Now values.
        ''' </summary>
        Private _createdDate As Date = Date.Now
        Private _modifiedDate As Date = Date.Now
        Private _itemType As String = String.Empty
        ''' <summary>
        ''' ItemCount and ListUrl are not constructor arguments. They stay 0 and empty unless set
        ''' afterwards.
        ''' </summary>
        Private _itemCount As Long = 0
        Private _listUrl As String = String.Empty

        ''' <summary>
        ''' Friend, so results are built only inside this assembly. Null strings passed in replace
        ''' the empty-string defaults.
        ''' </summary>
        Friend Sub New(ByVal path As String, ByVal title As String, ByVal createdDate As Date, ByVal modifiedDate As Date, ByVal itemType As String)
            MyBase.New(0)
            _path = path
            _title = title
            _createdDate = createdDate
            _modifiedDate = modifiedDate
            _itemType = itemType
        End Sub

        ''' <summary>
        ''' Gets Item Type.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ItemType() As String
            Get
                Return _itemType
            End Get
        End Property

        ''' <summary>
        ''' Gets Path.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Path() As String
            Get
                Return _path
            End Get
        End Property

        ''' <summary>
        ''' Gets Title.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Title() As String
            Get
                Return _title
            End Get
        End Property

        ''' <summary>
        ''' Gets Created Date.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CreatedDate() As Date
            Get
                Return _createdDate
            End Get
        End Property

        ''' <summary>
        ''' Gets Modified Date.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ModifiedDate() As Date
            Get
                Return _modifiedDate
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets count.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ItemCount() As Long
            Get
                Return _itemCount
            End Get
            Set(ByVal Value As Long)
                ' No range check, so negative values are stored.
                _itemCount = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets ListUrl.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ListUrl() As String
            Get
                Return _listUrl
            End Get
            Set(ByVal Value As String)
                ' Null is stored as given.
                _listUrl = Value
            End Set
        End Property
    End Class
End Namespace
