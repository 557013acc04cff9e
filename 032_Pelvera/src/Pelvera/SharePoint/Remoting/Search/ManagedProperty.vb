' Holds one search managed property as read-only values fixed at construction: its name, its
' description, whether it can be queried in full text and retrieved, and a type kept as text.
Namespace Pelvera.SharePoint.Remoting.Search
    ''' <summary>
    ''' Represents a managed property of the search service.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ManagedProperty
        Private _propertyName As String
        Private _description As String
        Private _fullTextQueriable As Boolean
        Private _retrievable As Boolean
        Private _type As String

        ''' <summary>
        ''' This constructor is Friend, so instances are made within the assembly, as
        ''' ManagedPropertyCollection.OnCollect does. Its argument order differs from the
        ''' ManagedPropertyRequestResult constructor, so swapped Boolean arguments would compile
        ''' without notice.
        ''' </summary>
        Friend Sub New(ByVal propertyName As String, ByVal description As String, ByVal fullTextQueriable As Boolean, ByVal retrievable As Boolean, ByVal type As String)
            _propertyName = propertyName
            _description = description
            _fullTextQueriable = fullTextQueriable
            _retrievable = retrievable
            _type = type
        End Sub

        Public ReadOnly Property PropertyName() As String
            Get
                Return _propertyName
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        Public ReadOnly Property FullTextQueriable() As Boolean
            Get
                Return _fullTextQueriable
            End Get
        End Property

        Public ReadOnly Property Retrievable() As Boolean
            Get
                Return _retrievable
            End Get
        End Property

        Public ReadOnly Property Type() As String
            Get
                Return _type
            End Get
        End Property
    End Class
End Namespace
