Imports System.Text
Namespace Pelvera.SharePoint.Remoting.Search
    ''' <summary>
    ''' Represents a query for searching sharepoint.
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class Query

        Protected _web As SPWeb
        Protected _searchService As SearchService
        Protected _credentials As System.Net.ICredentials
        Protected _queryString As String
        Protected _viewFields As String
        ''' <summary>
        ''' Defaults sent when callers leave them unchanged: 100 rows starting at position 1.
        ''' </summary>
        Protected _rowLimit As Long = 100
        Protected _startAt As Long = 1
        ''' <summary>
        ''' Stemming starts off while the other search options start on. The builders emit these
        ''' values as given.
        ''' </summary>
        Protected _enableStemming As Boolean = False
        Protected _ignoreAllNoiseQuery As Boolean = True
        Protected _trimDuplicates As Boolean = True
        Protected _implicitAndBehaviour As Boolean = True
        Protected _includeRelevanceResults As Boolean = True
        Protected _includeSpecialTermResults As Boolean = True
        Protected _includeHighConfidenceResults As Boolean = True
        Protected _sitesOnly As Boolean = False
        Protected _listOnly As Boolean = False
        Protected _foldersOnly As Boolean = False
        Protected _itemsOnly As Boolean = True
        ''' <summary>
        ''' Not initialized, so it starts at the enum's zero value.
        ''' </summary>
        Protected _searchResultType As SearchResultType
        ''' <summary>
        ''' Nothing until a subclass runs BuildSearchQuery. Each build replaces it with a new
        ''' builder.
        ''' </summary>
        Protected _xmlString As StringBuilder
        Protected _queryID As String = String.Empty
        Protected _relevance As String = String.Empty
        Protected _contentClass As String = String.Empty
        Protected _title As String = String.Empty
        Protected _count As String
        Protected _errorMessage As String = String.Empty

        ''' <summary>
        ''' Sets ViewFields to an empty string. Subclasses that need a property list must assign it
        ''' after calling this constructor.
        ''' </summary>
        Public Sub New(ByVal web As SPWeb, ByVal searchservice As SearchService)
            _web = web
            _searchService = searchservice
            _viewFields = String.Empty
        End Sub

        ''' <summary>
        ''' Enables stemming dictation.
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EnableStemming() As Boolean
            Get
                Return _enableStemming
            End Get
            Set(ByVal Value As Boolean)
                _enableStemming = Value
            End Set
        End Property

        ''' <summary>
        ''' Disables noise word removal in the query.
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IgnoreAllNoiseQuery() As Boolean
            Get
                Return _ignoreAllNoiseQuery
            End Get
            Set(ByVal Value As Boolean)
                ' Default True. The FAST builder writes it as ignoreallnoisequery, the XML
                ' builders as IgnoreAllNoiseQuery.
                _ignoreAllNoiseQuery = Value
            End Set
        End Property

        ''' <summary>
        ''' Individual words and property clauses in a query are joined by ANDs implicitly unless otherwise specified.
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ImplicitAndBehaviour() As Boolean
            Get
                Return _implicitAndBehaviour
            End Get
            Set(ByVal Value As Boolean)
                ' The property is spelled Behaviour, while the emitted element is
                ' ImplicitAndBehavior. Keep the element spelling when editing the builders.
                _implicitAndBehaviour = Value
            End Set
        End Property

        ''' <summary>
        ''' Query to be searched
        ''' </summary>
        ''' <value>String</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property QueryString() As String
            Get
                Return _queryString
            End Get
            Set(ByVal Value As String)
                ' Stored as given. KeywordQuery and FullTextSqlQuery XML-escape it, and FullTextSqlQuery treats
                ' null or whitespace as no query text.
                _queryString = Value
            End Set
        End Property

        ''' <summary>
        ''' Result type for the query.
        ''' </summary>
        ''' <value>SearchResultType</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ResultType() As SearchResultType
            Get
                Return _searchResultType
            End Get
            Set(ByVal Value As SearchResultType)
                ' Among the three builders, only FullTextSqlQuery adds this to the request.
                _searchResultType = Value
            End Set
        End Property

        ''' <summary>
        ''' Maximum number of datapoins to be returned in the result. Default value is 100.
        ''' </summary>
        ''' <value>Long</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RowLimit() As Long
            Get
                Return _rowLimit
            End Get
            Set(ByVal Value As Long)
                ' Not validated, so zero or negative values go into the request unchanged.
                _rowLimit = Value
            End Set
        End Property

        ''' <summary>
        ''' Position of first datapoint to return relative to first datapoint in the full result set.
        ''' </summary>
        ''' <value>Long</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property StartAt() As Long
            Get
                Return _startAt
            End Get
            Set(ByVal Value As Long)
                ' Not validated, so the value is emitted as the start position unchanged.
                _startAt = Value
            End Set
        End Property

        ''' <summary>
        ''' Trims all but the first datapoint that shares the same URL as an earlier datapoint in the result set.
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TrimDuplicates() As Boolean
            Get
                Return _trimDuplicates
            End Get
            Set(ByVal Value As Boolean)
                ' Default True. It is emitted by all three builders.
                _trimDuplicates = Value
            End Set
        End Property

        ''' <summary>
        ''' ViewFields for the query.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ViewFields() As String
            Get
                Return _viewFields
            End Get
            Set(ByVal Value As String)
                ' Emitted only by KeywordQuery, which appends the string as raw markup.
                _viewFields = Value
            End Set
        End Property

        ''' <summary>
        ''' Boolean indicates the query returns only folders.
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FoldersOnly() As Boolean
            Get
                Return _foldersOnly
            End Get
            Set(ByVal Value As Boolean)
                _foldersOnly = Value
            End Set
        End Property

        ''' <summary>
        ''' Indicates whether definition hits with low confidence should be included in the query.
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HighConfidenceDefinitionResults() As Boolean
            Get
                Return _includeHighConfidenceResults
            End Get
            Set(ByVal Value As Boolean)
                ' Backs the IncludeHighConfidenceResults element of the packet.
                _includeHighConfidenceResults = Value
            End Set
        End Property

        ''' <summary>
        ''' Indicates whether relevance results should be included in the query.
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IncludeRelevanceResults() As Boolean
            Get
                Return _includeRelevanceResults
            End Get
            Set(ByVal Value As Boolean)
                _includeRelevanceResults = Value
            End Set
        End Property

        ''' <summary>
        ''' Indicates whether special term results should be included in the query.
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IncludeSpecialTermResults() As Boolean
            Get
                Return _includeSpecialTermResults
            End Get
            Set(ByVal Value As Boolean)
                _includeSpecialTermResults = Value
            End Set
        End Property

        ''' <summary>
        ''' Boolean indicates the query returns only items.
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ItemsOnly() As Boolean
            Get
                Return _itemsOnly
            End Get
            Set(ByVal Value As Boolean)
                _itemsOnly = Value
            End Set
        End Property

        ''' <summary>
        ''' Boolean indicates the query returns only lists.
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ListOnly() As Boolean
            Get
                Return _listOnly
            End Get
            Set(ByVal Value As Boolean)
                _listOnly = Value
            End Set
        End Property

        ''' <summary>
        ''' Boolean indicates the query returns only sites.
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SitesOnly() As Boolean
            Get
                Return _sitesOnly
            End Get
            Set(ByVal Value As Boolean)
                _sitesOnly = Value
            End Set
        End Property

        ''' <summary>
        ''' Represents the count in the returned result.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns> String</returns>
        ''' <remarks></remarks>
        Public Property Count() As String
            Get
                Return _count
            End Get
            Set(ByVal Value As String)
                ' Kept as a string, and no builder here assigns it.
                _count = Value
            End Set
        End Property

        ''' <summary>
        ''' Represents the error message.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns> String</returns>
        ''' <remarks></remarks>
        Public Property ErrorMessage() As String
            Get
                Return _errorMessage
            End Get
            Set(ByVal Value As String)
                ' Starts as an empty string, not Nothing.
                _errorMessage = Value
            End Set
        End Property

        ''' <summary>
        ''' Friend, so the built request is read only inside this assembly. It returns Nothing
        ''' before BuildSearchQuery runs.
        ''' </summary>
        Friend ReadOnly Property XmlString() As StringBuilder
            Get
                Return _xmlString
            End Get
        End Property

        ''' <summary>
        ''' Builds the search query.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend MustOverride Sub BuildSearchQuery()
    End Class
End Namespace
