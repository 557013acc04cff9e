' Gathers managed properties into a collection. SearchService.AllManagedProperties creates a
' collection with the service URL and hands it to the request manager as an
' IManagedPropertyCollectRequest. Each ManagedPropertyRequestResult passed to OnCollect is turned
' into a ManagedProperty and appended. ManagedPropertyRequestResult carries the raw values between
' the two.
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting.Search
    ''' <summary>
    ''' Represents the collection of managed properties in the cross-farm search or a site collection.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ManagedPropertyCollection
        Inherits CollectionBase
        Implements IManagedPropertyCollectRequest

        Private _url As String

        ''' <summary>
        ''' The URL is only stored and exposed through Url for the request interface; no request is
        ''' sent from here, and the collection starts empty.
        ''' </summary>
        Public Sub New(ByVal webUrl As String)
            _url = webUrl
        End Sub

        ''' <summary>
        ''' Adds a managed property to ManagedPropertyCollection.
        ''' </summary>
        ''' <param name="managedProperty"></param>
        ''' <remarks></remarks>
        Public Overloads Sub Add(ByVal managedProperty As ManagedProperty)
            ' Writes to InnerList directly, which bypasses the OnInsert and OnValidate hooks of
            ' CollectionBase, and makes no null or duplicate check.
            MyBase.InnerList.Add(managedProperty)
        End Sub

        ''' <summary>
        ''' Gets the number of properties contained in the ManagedPropertyCollection.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads ReadOnly Property Count() As Int32
            Get
                ' Shadows CollectionBase.Count and returns the same number.
                Return MyBase.InnerList.Count
            End Get
        End Property

        ''' <summary>
        ''' Callback for Soap Request Manager.
        ''' </summary>
        ''' <param name="result">RequestResult</param>
        ''' <remarks></remarks>
        Public Sub OnCollect(ByVal result As RequestResult) Implements IManagedPropertyCollectRequest.OnCollect
            ' The cast throws InvalidCastException for any other RequestResult type, so only a
            ' ManagedPropertyRequestResult may be passed here.
            Dim propertyResult As ManagedPropertyRequestResult = CType(result, ManagedPropertyRequestResult)
            ' DisplayName becomes the PropertyName of the property. Each call appends, so repeated
            ' results for the same property produce duplicates.
            MyBase.InnerList.Add(New ManagedProperty(propertyResult.DisplayName, propertyResult.Description, propertyResult.FullTextQueriable, propertyResult.Retrievable, propertyResult.Type))
        End Sub

        Public ReadOnly Property Url() As String Implements RequestManagement.IManagedPropertyCollectRequest.Url
            Get
                Return _url
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Represents results of ManagedProperty queries.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ManagedPropertyRequestResult
        Inherits RequestResult

        Private _displayName As String
        Private _description As String
        Private _fullTextQueriable As Boolean
        Private _retrievable As Boolean
        Private _type As String

        ''' <summary>
        ''' Arguments run type, retrievable, fullTextQueriable, the reverse of the ManagedProperty
        ''' constructor, so the two Booleans must be passed in this order.
        ''' </summary>
        Public Sub New(ByVal displayName As String, ByVal description As String, ByVal type As String, ByVal retrievable As Boolean, ByVal fullTextQueriable As Boolean)
            MyBase.New(0)
            _displayName = displayName
            _description = description
            _fullTextQueriable = fullTextQueriable
            _retrievable = retrievable
            _type = type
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
