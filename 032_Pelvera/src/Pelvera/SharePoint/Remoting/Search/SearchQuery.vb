Imports System.Text
Namespace Pelvera.SharePoint.Remoting.Search
    ''' <summary>
    ''' Represents a query for searching sharepoint.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SearchQuery

        ''' <summary>
        ''' Keeps its own copies of every option and does not inherit Query, so default changes made
        ''' in Query do not reach this class.
        ''' </summary>
        Private _web As SPWeb
        Private _searchService As SearchService
        ''' <summary>
        ''' Only stored and exposed through Credentials.
        ''' </summary>
        Private _credentials As System.Net.ICredentials
        ''' <summary>
        ''' Keyword is the default query style.
        ''' </summary>
        Private _queryType As QueryType = QueryType.Keyword
        Private _query As String
        ''' <summary>
        ''' Unlike in Query, no constructor sets this, so it stays Nothing until assigned.
        ''' </summary>
        Private _viewFields As String
        ''' <summary>
        ''' Same defaults as Query: 100 rows starting at position 1.
        ''' </summary>
        Private _rowLimit As Long = 100
        Private _startAt As Long = 1
        Private _enableStemming As Boolean = False
        Private _ignoreAllNoiseQuery As Boolean = True
        Private _trimDuplicates As Boolean = True
        Private _implicitAndBehaviour As Boolean = True
        Private _includeRelevanceResults As Boolean = True
        Private _includeSpecialTermResults As Boolean = True
        Private _includeHighConfidenceResults As Boolean = True
        ''' <summary>
        ''' Starts True and can only be changed through the write-only ProcessItemsOnly.
        ''' </summary>
        Private _processItemsOnly As Boolean = True
        ''' <summary>
        ''' Not initialized, so it starts at the enum's zero value.
        ''' </summary>
        Private _searchResultType As SearchResultType
        Private _xmlString As StringBuilder
        Private _queryID As String = String.Empty
        Private _relevance As String = String.Empty
        Private _contentClass As String = String.Empty
        Private _title As String = String.Empty
        Private _count As String

        ''' <summary>
        ''' Only the web and search service are set. ViewFields, QueryType and the option flags keep
        ''' the initial values above.
        ''' </summary>
        Public Sub New(ByVal web As SPWeb, ByVal searchservice As SearchService)
            _web = web
            _searchService = searchservice
        End Sub

        ''' <summary>
        ''' Credential to be used with the search.
        ''' </summary>
        ''' <value>ICredentials</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Credentials() As System.Net.ICredentials
            Get
                Return _credentials
            End Get
            Set(ByVal Value As System.Net.ICredentials)
                ' Stored as given, and null is accepted.
                _credentials = Value
            End Set
        End Property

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
                _implicitAndBehaviour = Value
            End Set
        End Property

        ''' <summary>
        ''' Query to be searched
        ''' </summary>
        ''' <value>String</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Query() As String
            Get
                Return _query
            End Get
            Set(ByVal Value As String)
                ' This class calls the text Query, while the Query base class calls the same value
                ' QueryString.
                _query = Value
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
                ' Stored only. Nothing in this class turns it into a filter.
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
                ' Not validated, so zero or negative values are kept.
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
                ' Not validated, so any value is kept as the start position.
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
                _viewFields = Value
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
                ' Backed by the same flag that an IncludeHighConfidenceResults element would
                ' carry.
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
        ''' Boolean indicates the query is for text-searchable items. 
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public WriteOnly Property ProcessItemsOnly() As Boolean
            Set(ByVal Value As Boolean)
                ' Write-only, so callers cannot read back the value they set.
                _processItemsOnly = Value
            End Set
        End Property

        ''' <summary>
        ''' QueryType.
        ''' </summary>
        ''' <value>QueryType</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property QueryType() As QueryType
            Get
                Return _queryType
            End Get
            Set(ByVal Value As QueryType)
                ' Only stores the style. The Query text is left unchanged and is not converted
                ' between syntaxes.
                _queryType = Value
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
                ' Kept as a string, not a number, matching Query.Count.
                _count = Value
            End Set
        End Property

    End Class
End Namespace
