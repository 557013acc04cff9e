' Holds the full set of search settings that XmlSerializer reads and writes as a
' SearchRuleSettings element. These are keyword text, filter flags, start and row-limit numbers,
' and nested lists of managed properties, rules, fields and property conditions. The constructor
' supplies the defaults. XmlSerializer runs it before applying the XML, so any attribute or list
' missing from the XML keeps its default.
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports Pelvera.SharePoint.Remoting.Search

Namespace Pelvera.SharePoint.Remoting.UI
	<XmlType("SearchRuleSettings")> _
	Public Class SearchRules
		''' <summary>
		''' Lists start empty rather than Nothing, so callers can add to them directly.
		''' </summary>
		Public Sub New()
			Me.CustomProperties = New List(Of ManagedProperties)()
			Me.Rules = New List(Of Rules)()
			Me.CustomFields = New List(Of FieldCollection)()
			Me.SearchResultsType = Search.SearchResultType.AllResults
			Me.AndFilter = True
			Me.searchScopeLevel = ScopeLevel.CurrentSiteAndSubSite
            Me.SearchEnumeration = SearchEnumerationLevel.ItemsOnly
			Me.EnableStemming = False
			Me.TrimDuplicates = True
			Me.IgnoreAllNoiseQuery = False
			Me.IncludeRelevanceResults = True
			Me.IncludeHighDefinitionResults = False
			Me.IncludeSpecialTermResults = True
			Me.KeywordSearch = True
			Me.startAt = 1
			Me.rowLimit = 100
			Me.EnableSearchBuffering = True
			Me.WebUrl = String.Empty
			Me.PropertyCollection = New List(Of PropertyCollection)()
		End Sub
        ''' <summary>
        ''' Scope and the four keyword strings get no default, so they stay Nothing and
        ''' XmlSerializer omits them until set.
        ''' </summary>
        <XmlAttribute()> _
        Public Scope As String
        <XmlAttribute()> _
        Public AnyKeyword As String
        <XmlAttribute()> _
        Public NoneOfTheseWords As String
        <XmlAttribute()> _
        Public AllKeywords As String
        <XmlAttribute()> _
        Public ExactPhrase As String
		''' <summary>
		''' Serialized as a ManagedProperties element whose children are ManagedProperty elements;
		''' the item name overrides the type's XmlType name.
		''' </summary>
		<XmlArrayItem("ManagedProperty")> _
		<XmlArray("ManagedProperties")> _
		Public CustomProperties As List(Of ManagedProperties)
        <XmlArrayItem("Rule")> _
        <XmlArray("Rules")> _
        Public Rules As List(Of Rules)
		<XmlArrayItem("SearchField")> _
        <XmlArray("SearchFieldCollection")> _
        Public CustomFields As List(Of FieldCollection)
		''' <summary>
		''' Enum attributes are written by member name, such as the default AllResults.
		''' </summary>
		<XmlAttribute()> _
		Public SearchResultsType As Search.SearchResultType
		<XmlAttribute()> _
		Public AndFilter As Boolean
		<XmlAttribute()> _
		Public searchScopeLevel As ScopeLevel
        <XmlAttribute()> _
        Public SearchEnumeration As SearchEnumerationLevel
        <XmlAttribute()> _
        Public EnableStemming As Boolean
        <XmlAttribute()> _
        Public TrimDuplicates As Boolean
        <XmlAttribute()> _
        Public IgnoreAllNoiseQuery As Boolean
        <XmlAttribute()> _
        Public IncludeRelevanceResults As Boolean
        <XmlAttribute()> _
        Public IncludeHighDefinitionResults As Boolean
        <XmlAttribute()> _
        Public IncludeSpecialTermResults As Boolean
        <XmlAttribute()> _
        Public KeywordSearch As Boolean
        <XmlAttribute()> _
        Public startAt As Integer
        <XmlAttribute()> _
        Public rowLimit As Integer
        <XmlAttribute()> _
        Public EnableSearchBuffering As Boolean
        <XmlAttribute()> _
        Public WebUrl As String
        ''' <summary>
        ''' Written as SearchPropertyCollection with one SearchProperty child per entry.
        ''' </summary>
        <XmlArrayItem("SearchProperty")> _
        <XmlArray("SearchPropertyCollection")> _
        Public PropertyCollection As List(Of PropertyCollection)
	End Class
End Namespace
