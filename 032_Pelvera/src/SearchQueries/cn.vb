' Holds the settings for a keyword search against a SharePoint search service. It also holds the
' service client and the item records used with it. SearchQuery is a set of query options with
' defaults: keyword mode, rows starting at 1, at most 100 rows, and most feature flags on. Its
' getters and setters store values without checks. SearchServiceClient is built from a URL, a
' service type, an accessibility flag and an error message worked out by its caller, and each read
' of Scopes or ManagedProperties asks the connection to fill a new collection. FileInfo is a
' read-only record of one item, plus a settable count and tag.
Imports System.Net
Imports App.SharePointSync
Imports SiteManagement

Namespace SearchQueries

    Public Class SearchQuery

#Region "Private Variables"

        Private m_siteConfig As SharePointWeb
        Private m_SearchService As SearchServiceClient
        Private m_credentials As System.Net.ICredentials
        ''' <summary>
        ''' Queries start in keyword mode unless QueryMode is changed.
        ''' </summary>
        Private m_queryType As Pelvera.SharePoint.Remoting.Search.QueryType = Pelvera.SharePoint.Remoting.Search.QueryType.Keyword
        Private m_queryText As String
        Private m_sortKey As String
        ''' <summary>
        ''' By default rows are counted from 1 and at most 100 are returned. The RowLimit and
        ''' StartRow setters accept any Long, including zero or negative values, without checking.
        ''' </summary>
        Private m_rowLimit As Long = 100
        Private m_startRow As Long = 1
        ''' <summary>
        ''' Deduplication starts off, while highlighting, sorting, phonetic matching, collapsing,
        ''' fallback and property retrieval all start on.
        ''' </summary>
        Private m_deduplicateResults As Boolean = False
        Private m_returnAllProperties As Boolean = True
        Private m_highlightTerms As Boolean = True
        Private m_retrieveProperties As Boolean = True
        Private m_enableSorting As Boolean = True
        Private m_enablePhonetic As Boolean = True
        Private m_enableCollapsing As Boolean = True
        Private m_enableFallback As Boolean = True
        Private m_searchResultType As Pelvera.SharePoint.Remoting.Search.SearchResultType
        Private m_inputSQL As System.Text.StringBuilder
        Private m_additionalProperty As String = String.Empty
        Private m_searchMetaData As String = String.Empty
        Private m_searchScope As String = String.Empty
        Private m_queryKeyWord As String = String.Empty
        Private m_clientTag As String

#End Region

        ''' <summary>
        ''' Stores the web and the search client as given; the constructor checks neither for
        ''' Nothing and sends no request.
        ''' </summary>
        Public Sub New(ByVal siteConfig As SharePointWeb, ByVal searchService As SearchServiceClient)
            m_siteConfig = siteConfig
            m_SearchService = searchService
        End Sub

#Region "Properties"

        ''' <summary>
        ''' Sets of get the web service credentials.
        ''' </summary>
        ''' <value>provides web service credentials.</value>
        Public Property Credentials() As ICredentials
            Get
                Return Me.m_credentials
            End Get
            Set(ByVal value As ICredentials)
                Me.m_credentials = value
            End Set
        End Property

        Public Property DeduplicateResults() As Boolean
            Get
                Return Me.m_deduplicateResults
            End Get
            Set(ByVal Value As Boolean)
                Me.m_deduplicateResults = Value
            End Set
        End Property

        Public Property ReturnAllProperties() As Boolean
            Get
                Return Me.m_returnAllProperties
            End Get
            Set(ByVal value As Boolean)
                Me.m_returnAllProperties = value
            End Set
        End Property

        Public Property RetrieveProperties() As Boolean
            Get
                Return Me.m_retrieveProperties
            End Get
            Set(ByVal Value As Boolean)
                Me.m_retrieveProperties = Value
            End Set
        End Property

        ''' <summary>
        ''' Enables you to specify the text that is used to query the Web service to 
        ''' access the search results.
        ''' </summary>
        Public Property QueryText() As String
            Get
                Return Me.m_queryText
            End Get
            Set(ByVal Value As String)
                Me.m_queryText = Value
            End Set
        End Property

        Public Property ResultType() As Pelvera.SharePoint.Remoting.Search.SearchResultType
            Get
                Return Me.m_searchResultType
            End Get
            Set(ByVal value As Pelvera.SharePoint.Remoting.Search.SearchResultType)
                Me.m_searchResultType = value
            End Set
        End Property

        Public Property RowLimit() As Long
            Get
                Return Me.m_rowLimit
            End Get
            Set(ByVal Value As Long)
                Me.m_rowLimit = Value
            End Set
        End Property

        Public Property StartRow() As Long
            Get
                Return Me.m_startRow
            End Get
            Set(ByVal Value As Long)
                Me.m_startRow = Value
            End Set
        End Property

        Public Property HighlightTerms() As Boolean
            Get
                Return Me.m_highlightTerms
            End Get
            Set(ByVal Value As Boolean)
                Me.m_highlightTerms = Value
            End Set
        End Property

        Public Property SortKey() As String
            Get
                Return Me.m_sortKey
            End Get
            Set(ByVal value As String)
                Me.m_sortKey = value
            End Set
        End Property

        Public Property EnableCollapsing() As Boolean
            Get
                Return Me.m_enableCollapsing
            End Get
            Set(ByVal Value As Boolean)
                Me.m_enableCollapsing = Value
            End Set
        End Property

        Public Property EnableSorting() As Boolean
            Get
                Return Me.m_enableSorting
            End Get
            Set(ByVal Value As Boolean)
                Me.m_enableSorting = Value
            End Set
        End Property

        Public Property EnablePhonetic() As Boolean
            Get
                Return Me.m_enablePhonetic
            End Get
            Set(ByVal Value As Boolean)
                Me.m_enablePhonetic = Value
            End Set
        End Property

        ''' <summary>
        ''' Write-only, so the fallback flag can be set but not read back through this class.
        ''' </summary>
        Public WriteOnly Property EnableFallback() As Boolean
            Set(ByVal Value As Boolean)
                Me.m_enableFallback = Value
            End Set
        End Property

        ''' <summary>
        ''' Backed by the query type field, which defaults to Keyword.
        ''' </summary>
        Public Property QueryMode() As Pelvera.SharePoint.Remoting.Search.QueryType
            Get
                Return Me.m_queryType
            End Get
            Set(ByVal Value As Pelvera.SharePoint.Remoting.Search.QueryType)
                Me.m_queryType = Value
            End Set
        End Property

        Public Property ClientTag() As String
            Get
                Return Me.m_clientTag
            End Get
            Set(ByVal Value As String)
                Me.m_clientTag = Value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Read-only record for one item. The base is constructed with 0, and Count and Tag start at 0
    ''' and empty until a caller sets them.
    ''' </summary>
    Public Class FileInfo
        Inherits CollectResult2

        Private m_name As String = String.Empty
        Private m_title As String = String.Empty
        ''' <summary>
        ''' These DateTime.Now defaults are always replaced, since the only constructor assigns both
        ''' dates.
        ''' </summary>
        Private m_created As Date = DateTime.Now
        Private m_modified As Date = DateTime.Now
        Private m_value As String = String.Empty
        Private m_count As Long = 0
        Private m_tag As String = String.Empty

        ''' <summary>
        ''' Friend, so items are created only inside this assembly; the arguments are stored as
        ''' given without null checks.
        ''' </summary>
        Friend Sub New(ByVal name As String, ByVal title As String, ByVal created As Date, ByVal modified As Date, ByVal value As String)
            MyBase.New(0)

            m_name = name
            m_title = title
            m_created = created
            m_modified = modified
            m_value = value

        End Sub
        Public ReadOnly Property Value() As String

            Get
                Return m_value

            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property
        Public ReadOnly Property Title() As String
            Get
                Return m_title
            End Get
        End Property
        Public ReadOnly Property Created() As Date
            Get
                Return m_created
            End Get
        End Property
        Public ReadOnly Property Modified() As Date
            Get
                Return m_modified
            End Get
        End Property
        Public Property Count() As Long
            Get
                Return m_count
            End Get
            Set(ByVal Value As Long)
                m_count = Value
            End Set
        End Property
        Public Property Tag() As String
            Get
                Return m_tag
            End Get
            Set(ByVal Value As String)
                m_tag = Value
            End Set
        End Property

    End Class

    Public Class SearchServiceClient
        Implements ISearchResult

        Private m_siteConfig As SharePointConnection
        Private m_url As String
        Private m_searchServiceType As Pelvera.SharePoint.Remoting.Search.SearchServiceType
        Private m_isServiceAccessible As Boolean
        Private m_serviceErrorMessage As String
        Private m_dataColManagedProperty As SearchItemCollection
        Private m_dataColScope As SimpleItemCollection

        ''' <summary>
        ''' Takes the accessibility flag and error message already determined by the caller; this
        ''' class does not probe the service itself.
        ''' </summary>
        Friend Sub New(ByVal siteConfig As SharePointConnection, ByVal url As String, ByVal searchServiceType As Pelvera.SharePoint.Remoting.Search.SearchServiceType, ByVal isServiceAccessible As Boolean, ByVal serviceErrorMessage As String)
            m_siteConfig = siteConfig
            m_url = url
            m_searchServiceType = searchServiceType
            m_isServiceAccessible = isServiceAccessible
            m_serviceErrorMessage = serviceErrorMessage

        End Sub

#Region "Properties"

        Public Property ServiceType() As Pelvera.SharePoint.Remoting.Search.SearchServiceType
            Get
                Return m_searchServiceType
            End Get
            Set(ByVal value As Pelvera.SharePoint.Remoting.Search.SearchServiceType)
                m_searchServiceType = value
            End Set
        End Property

        Public ReadOnly Property IsServiceAccessible() As Boolean
            Get
                Return m_isServiceAccessible
            End Get
        End Property

        ''' <summary>
        ''' Returns the same field as IsServiceAccessible, so the two properties always agree.
        ''' </summary>
        Public ReadOnly Property IsServiceAvailable() As Boolean
            Get
                Return m_isServiceAccessible
            End Get
        End Property

        ''' <summary>
        ''' Each read builds a new collection for the stored URL and has the connection fill it.
        ''' Every access therefore sends a fresh request and replaces the cached field, so read once
        ''' and keep the result when looping.
        ''' </summary>
        Public ReadOnly Property Scopes() As SimpleItemCollection
            Get
                m_dataColScope = New SimpleItemCollection(m_url)
                m_siteConfig.DispatchCollectRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.CollectScope, m_dataColScope, False, "")
                Return m_dataColScope
            End Get
        End Property

        ''' <summary>
        ''' Same pattern as Scopes: a new collection on every read, filled through the
        ''' managed-property request type.
        ''' </summary>
        Public ReadOnly Property ManagedProperties() As SearchItemCollection
            Get
                m_dataColManagedProperty = New SearchItemCollection(m_url)
                m_siteConfig.DispatchCollectRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.CollectManagedProperty, m_dataColManagedProperty, False, "")
                Return m_dataColManagedProperty
            End Get
        End Property

        ''' <summary>
        ''' Holds the message passed to the constructor; the Scopes and ManagedProperties requests
        ''' do not update it.
        ''' </summary>
        Public ReadOnly Property ServiceErrorMessage() As String
            Get
                Return m_serviceErrorMessage
            End Get
        End Property

#End Region

    End Class

End Namespace
