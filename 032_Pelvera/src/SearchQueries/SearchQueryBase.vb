' Holds the settings shared by every query builder and the StringBuilder each of them fills.
' Subclasses read the protected fields directly inside BuildSearchQuery. The expected order is:
' construct with a site and a search service client, set properties, call BuildSearchQuery, then
' read QueryBuilder. Properties store values without validation and trigger no rebuild, so a
' change appears only after the next build. The field initializers give the defaults a builder
' writes when a property is never set.
Imports System.Text

Namespace SearchQueries
    ''' <summary>
    ''' Base class for all the search queries.
    ''' </summary>
    Public MustInherit Class SearchQueryBase
        Protected _connectionContext As SiteManagement.SharePointWeb
        Protected _queryOptions As SearchServiceClient
        Protected _credentials As System.Net.ICredentials

        ''' <summary>
        ''' No initializer, so it is Nothing until SearchText is set. The builders write that case
        ''' as no search text: nothing appended, only an end marker, or the blank-text resource.
        ''' </summary>
        Protected _searchText As String
        ''' <summary>
        ''' Holds serialized XML for builders that append a property list. The constructor resets it
        ''' to empty, and subclasses may overwrite it in their own constructors.
        ''' </summary>
        Protected _xmlFilter As String

        ''' <summary>
        ''' With these defaults, a builder whose paging properties are never set writes a first row
        ''' of 1 and a limit of 100.
        ''' </summary>
        Protected _rowLimit As Long = 100
        Protected _startRow As Long = 1
        ''' <summary>
        ''' Flag defaults: duplicate trimming off, and relevance sorting, stemming, query rules,
        ''' personalization, highlighting and best bets on. The builders write them in lower case.
        ''' </summary>
        Protected _trimDuplicates As Boolean = False
        Protected _sortByRelevance As Boolean = True
        Protected _enableStemming As Boolean = True
        Protected _enableQueryRules As Boolean = True
        Protected _enablePersonalization As Boolean = True
        Protected _enableHighlighting As Boolean = True
        Protected _enableBestBets As Boolean = True
        Protected _enableSuggestions As Boolean = False
        Protected _refreshResults As Boolean = False
        Protected _collapseDuplicates As Boolean = False
        Protected _includeSummary As Boolean = True
        ''' <summary>
        ''' No initializer, so it starts at the enum's default value until ResultType is set.
        ''' </summary>
        Protected _resultType As Pelvera.SharePoint.Remoting.Search.SearchResultType
        ''' <summary>
        ''' Nothing until a subclass builds, and each BuildSearchQuery call assigns a new instance.
        ''' </summary>
        Protected _queryBuilder As System.Text.StringBuilder

        Protected _extraParameters As String = String.Empty
        Protected _resultSourceId As String = String.Empty
        Protected _scopeFilter As String = String.Empty
        Protected _additionalFilter As String = String.Empty
        ''' <summary>
        ''' Unlike the string fields around it, this one starts as Nothing rather than String.Empty.
        ''' </summary>
        Protected _sortBy As String
        Protected _refinementFilter As String = String.Empty

        ''' <summary>
        ''' Builds the search query string.
        ''' </summary>
        Protected Friend MustOverride Sub BuildSearchQuery()

        ''' <summary>
        ''' Constructor of the SearchQueryBase.
        ''' </summary>
        ''' <param name="connectionContext">Specifies the site.</param>
        ''' <param name="queryOptions">Specifies the search service client.</param>
        Public Sub New(connectionContext As SiteManagement.SharePointWeb, queryOptions As SearchServiceClient)
            ' Stores both references as given, without checks.
            _connectionContext = connectionContext
            _queryOptions = queryOptions
            ' This runs before any subclass constructor body, so a subclass that generates a
            ' property list overwrites this empty value.
            _xmlFilter = String.Empty
        End Sub

        Public Property TrimDuplicates As Boolean
            Get
                Return _trimDuplicates
            End Get
            Set(value As Boolean)
                _trimDuplicates = value
            End Set
        End Property

        Public Property SortByRelevance As Boolean
            Get
                Return _sortByRelevance
            End Get
            Set(value As Boolean)
                _sortByRelevance = value
            End Set
        End Property

        Public Property EnableQueryRules As Boolean
            Get
                Return _enableQueryRules
            End Get
            Set(value As Boolean)
                _enableQueryRules = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the search text.
        ''' </summary>
        Public Property SearchText As String
            Get
                Return _searchText
            End Get
            Set(value As String)
                _searchText = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the search results type whether it is AllResults or DocumentLibrary or List items.
        ''' </summary>
        Public Property ResultType As Pelvera.SharePoint.Remoting.Search.SearchResultType
            Get
                Return _resultType
            End Get
            Set(value As Pelvera.SharePoint.Remoting.Search.SearchResultType)
                ' ScopedSearchQuery reads this during a build, and the GetResultTypeLabel methods
                ' read it too. A type with no matching case maps to an empty label.
                _resultType = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the maximum number of rows to be returned by the search site.
        ''' </summary>
        Public Property RowLimit As Long
            Get
                Return _rowLimit
            End Get
            Set(value As Long)
                ' Accepts any Long, including zero or negatives. Builders convert it with CStr, so
                ' 250 is written as 250.
                _rowLimit = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the first row to be returned.
        ''' </summary>
        Public Property StartRow As Long
            Get
                Return _startRow
            End Get
            Set(value As Long)
                ' No range check either; the value is written as given, with 1 as the default.
                _startRow = value
            End Set
        End Property

        Public Property EnableStemming As Boolean
            Get
                Return _enableStemming
            End Get
            Set(value As Boolean)
                _enableStemming = value
            End Set
        End Property

        Public Property XmlFilter As String
            Get
                Return _xmlFilter
            End Get
            Set(value As String)
                ' Replaces any list a subclass built in its constructor. Nothing is allowed and
                ' appends no text when built.
                _xmlFilter = value
            End Set
        End Property

        Public Property CollapseDuplicates As Boolean
            Get
                Return _collapseDuplicates
            End Get
            Set(value As Boolean)
                _collapseDuplicates = value
            End Set
        End Property

        Public Property EnableBestBets As Boolean
            Get
                Return _enableBestBets
            End Get
            Set(value As Boolean)
                _enableBestBets = value
            End Set
        End Property

        Public Property EnablePersonalization As Boolean
            Get
                Return _enablePersonalization
            End Get
            Set(value As Boolean)
                _enablePersonalization = value
            End Set
        End Property

        Public Property EnableHighlighting As Boolean
            Get
                Return _enableHighlighting
            End Get
            Set(value As Boolean)
                _enableHighlighting = value
            End Set
        End Property

        Public Property IncludeSummary As Boolean
            Get
                Return _includeSummary
            End Get
            Set(value As Boolean)
                _includeSummary = value
            End Set
        End Property

        Public Property RefreshResults As Boolean
            Get
                Return _refreshResults
            End Get
            Set(value As Boolean)
                _refreshResults = value
            End Set
        End Property

        Public Property EnableSuggestions As Boolean
            Get
                Return _enableSuggestions
            End Get
            Set(value As Boolean)
                _enableSuggestions = value
            End Set
        End Property

        Public Property SortBy As String
            Get
                Return _sortBy
            End Get
            Set(value As String)
                _sortBy = value
            End Set
        End Property

        Public Property RefinementFilter As String
            Get
                Return _refinementFilter
            End Get
            Set(value As String)
                _refinementFilter = value
            End Set
        End Property

        Friend ReadOnly Property QueryBuilder As System.Text.StringBuilder
            Get
                ' Returns Nothing before the first build. After a build it is the instance from
                ' that call, and a later build swaps in a new instance rather than clearing this
                ' one.
                Return _queryBuilder
            End Get
        End Property
    End Class
End Namespace
