' Holds the options of a remote search as public fields with defaults, plus small value holders
' for property pairs, sort fields, refiners and scope details. No method here validates or
' combines the values; the lists start empty and callers fill the fields directly.
Imports Microsoft.VisualBasic
Imports Pelvera.SharePoint.Remoting.UI

Namespace Pelvera.SharePoint.Remoting.Search

    ''' <summary>
    ''' The three lists are created with the object, so callers can add entries without null checks.
    ''' </summary>
    Public Class SearchSettings

        Public QueryTemplate As String
        Public ScopeUrl As String
        Public SortBy As String
        Public RankingModel As String

        Public ResultsUrl As String
        Public Properties As New List(Of PropertyPair)
        Public Refiners As New List(Of RefinerGroup)
        Public SortFields As New List(Of SortField)

        ''' <summary>
        ''' Defaults: all results, duplicates trimmed, current site and subsites, items only, query
        ''' rules, summaries and phonetic matching on, the rest off.
        ''' </summary>
        Public ResultType As SearchResultType = SearchResultType.AllResults

        Public TrimDuplicates As Boolean = True
        Public Scope As ScopeLevel = ScopeLevel.CurrentSiteAndSubSite
        Public EnumerationLevel As SearchEnumerationLevel = SearchEnumerationLevel.ItemsOnly
        Public EnableStemming As Boolean = False
        Public EnableQueryRules As Boolean = True
        Public IncludeHiddenItems As Boolean = False
        Public SummaryEnabled As Boolean = True
        Public UseLocation As Boolean = False
        Public EnablePhonetic As Boolean = True
        Public AllowFuzzy As Boolean = False

    End Class

    ''' <summary>
    ''' The parameterless constructor leaves Name and Value as empty strings rather than Nothing.
    ''' </summary>
    Public Class PropertyPair
        Public Name As String = ""
        Public Value As String = ""
        Public Sub New()
        End Sub
        Public Sub New(ByVal propertyName As String, ByVal propertyValue As String)
            Me.Name = propertyName
            Me.Value = propertyValue
        End Sub
    End Class

    ''' <summary>
    ''' Direction is a free string; nothing here checks its value.
    ''' </summary>
    Public Class SortField
        Public PropertyName As String = ""
        Public Direction As String = ""
        Public Sub New()

        End Sub
        Public Sub New(ByVal fieldName As String, ByVal sortDirection As String)
            Me.PropertyName = fieldName
            Me.Direction = sortDirection
        End Sub
    End Class

    ''' <summary>
    ''' Neither constructor sets ScopeDetail, so it stays Nothing until a caller assigns it.
    ''' </summary>
    Public Class RefinerGroup
        Public RefinerName As String = ""
        Public RefinerLabel As String = ""
        Public ScopeDetail As SearchScopeInfo
        Public Sub New()

        End Sub

        Public Sub New(ByVal refinerKey As String, ByVal label As String)
            Me.RefinerName = refinerKey
            Me.RefinerLabel = label
        End Sub
    End Class

    ''' <summary>
    ''' Every field starts as an empty string; the six-argument constructor assigns them in
    ''' parameter order.
    ''' </summary>
    Public Class SearchScopeInfo
        Public Title As String = ""
        Public DisplayName As String = ""
        Public Url As String = ""
        Public Description As String = ""
        Public Owner As String = ""
        Public Category As String = ""
        Public Sub New()

        End Sub

        Public Sub New(ByVal scopeTitle As String, ByVal scopeDisplayName As String, ByVal scopeUrl As String, ByVal scopeDescription As String, ByVal scopeOwner As String,
                       ByVal scopeCategory As String)
            Me.Title = scopeTitle
            Me.DisplayName = scopeDisplayName
            Me.Url = scopeUrl
            Me.Description = scopeDescription
            Me.Owner = scopeOwner
            Me.Category = scopeCategory
        End Sub
    End Class

End Namespace
