' Gathers search scopes into a collection. SearchService.Scopes creates a ScopeCollection with the
' service URL and hands it to the request manager as an IScopeCollectRequest. Each
' ScopeRequestResult passed to OnCollect is turned into a read-only Scope. Scope and
' ScopeRequestResult hold the same three text values: name, description and ID.
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting.Search
    ''' <summary>
    ''' Represents a search scope.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Scope
        Private _displayName As String
        Private _description As String
        Private _id As String

        ''' <summary>
        ''' This constructor is Friend, so scopes are made within the assembly, as OnCollect does,
        ''' and their values cannot change afterwards.
        ''' </summary>
        Friend Sub New(ByVal scopeName As String, ByVal description As String, ByVal id As String)
            _displayName = scopeName
            _description = description
            _id = id
        End Sub

        Public ReadOnly Property DisplayName() As String
            Get
                Return _displayName
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        ''' <summary>
        ''' The ID is kept as text and is not parsed.
        ''' </summary>
        Public ReadOnly Property ID() As String
            Get
                Return _id
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Represents the collection of scopes in the cross-farm search or a site collection.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ScopeCollection
        Inherits CollectionBase
        Implements IScopeCollectRequest

        Private _url As String

        ''' <summary>
        ''' Only stores the URL, which Url exposes for the request interface; the collection starts
        ''' empty.
        ''' </summary>
        Public Sub New(ByVal webUrl As String)
            _url = webUrl
        End Sub

        ''' <summary>
        ''' Adds a Scope to ScopeCollection.
        ''' </summary>
        ''' <param name="scope"></param>
        ''' <remarks></remarks>
        Public Overloads Sub Add(ByVal scope As Scope)
            ' Adds straight to InnerList, skipping the OnInsert and OnValidate hooks of
            ' CollectionBase, with no null or duplicate check.
            MyBase.InnerList.Add(scope)
        End Sub

        ''' <summary>
        ''' Gets the number of scopes contained in the ScopeCollection.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads ReadOnly Property Count() As Int32
            Get
                Return MyBase.InnerList.Count
            End Get
        End Property

        ''' <summary>
        ''' Callback for Soap Request Manager.
        ''' </summary>
        ''' <param name="result">RequestResult</param>
        ''' <remarks></remarks>
        Public Sub OnCollect(ByVal result As RequestResult) Implements IScopeCollectRequest.OnCollect
            ' Any result that is not a ScopeRequestResult makes this cast throw
            ' InvalidCastException.
            Dim scopeResult As ScopeRequestResult = CType(result, ScopeRequestResult)
            ' Name maps to DisplayName. Each call appends, so a scope reported twice appears
            ' twice.
            MyBase.InnerList.Add(New Scope(scopeResult.Name, scopeResult.Description, scopeResult.ID))
        End Sub

        Public ReadOnly Property Url() As String Implements RequestManagement.IScopeCollectRequest.Url
            Get
                Return _url
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Represents results of ScopeCollection queries.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ScopeRequestResult
        Inherits RequestResult

        Private _name As String
        Private _description As String
        Private _id As String

        ''' <summary>
        ''' The argument order matches the Scope constructor: name, description, ID.
        ''' </summary>
        Public Sub New(ByVal scopeName As String, ByVal Description As String, ByVal id As String)
            MyBase.New(0)
            _name = scopeName
            _description = Description
            _id = id
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        Public ReadOnly Property ID() As String
            Get
                Return _id
            End Get
        End Property
    End Class

End Namespace
