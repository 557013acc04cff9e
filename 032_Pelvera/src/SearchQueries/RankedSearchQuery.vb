' Builds an XML query packet for a ranked search and attaches a fixed list of seventeen property
' elements. The constructor serializes that list once into _xmlFilter. BuildSearchQuery then wraps
' the escaped search text, the paging values and seven Boolean flags in resource-defined markup,
' and appends the stored list just before the closing packet marker. Because the list lives in the
' shared field, setting XmlFilter after construction replaces what every later build emits.
' GetResultTypeLabel maps the result type to labels and uses ranked-specific resources for four
' document types.
Imports System.Xml.Linq
Imports SharePointDefinition

Namespace SearchQueries
    ''' <summary>
    ''' Builds a search query that carries a generated list of properties.
    ''' </summary>
    Public Class RankedSearchQuery
        Inherits SearchQueryBase

        Public Sub New(connectionContext As SiteManagement.SharePointWeb, queryOptions As SearchServiceClient)
            ' The base constructor runs first and sets _xmlFilter to String.Empty. The assignment
            ' at the end of this constructor then replaces it.
            MyBase.New(connectionContext, queryOptions)
            ' XNamespace.Get with an empty string is the empty namespace, so these names carry no
            ' namespace and the serialized elements get no xmlns attribute.
            Dim xname = XNamespace.Get("").GetName(ResourceStrings.PropertiesElement())
            Dim refName = XNamespace.Get("").GetName(ResourceStrings.PropertyElement())
            Dim attName = XNamespace.Get("").GetName(ResourceStrings.NameAttribute())

            ' Each child gets a name attribute from a resource and an empty string as content.
            ' Empty string content makes LINQ to XML write a start tag and an end tag rather than
            ' a self-closing element. Children keep the order written here, property one through
            ' seventeen.
            Dim metadataElement = New XElement(xname,
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty1()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty2()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty3()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty4()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty5()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty6()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty7()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty8()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty9()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty10()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty11()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty12()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty13()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty14()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty15()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty16()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.RankedProperty17()), "")
                    )

            ' XElement.ToString serializes with indentation, so the stored text contains line
            ' breaks and spaces between child elements. The list is computed once per instance and
            ' reused by every build.
            _xmlFilter = metadataElement.ToString()
        End Sub

        ''' <summary>
        ''' Builds the search query.
        ''' </summary>
        Protected Friend Overrides Sub BuildSearchQuery()
            Try
                ' A new builder per call, so building twice with unchanged settings yields the
                ' same text rather than a doubled query.
                _queryBuilder = New System.Text.StringBuilder()
                ' The order of these appends is the packet's structure: packet start, ranked query
                ' start, query text, context end, then the ranked options block ahead of the
                ' paging values and flags.
                _queryBuilder.Append(ResourceStrings.QueryPacketStart())
                _queryBuilder.Append(ResourceStrings.RankedQueryStart())
                _queryBuilder.Append(ResourceStrings.RankedQueryTextStart())
                ' SecurityElement.Escape turns the XML special characters into entities, so a
                ' search for a<b&c is written as a&lt;b&amp;c and stays data inside the text
                ' element. A Nothing search text escapes to Nothing, which string + treats as
                ' empty, leaving only the end marker.
                _queryBuilder.Append(System.Security.SecurityElement.Escape(_searchText) + ResourceStrings.QueryTextEnd())
                _queryBuilder.Append(ResourceStrings.QueryContextEnd())
                _queryBuilder.Append(ResourceStrings.RankedQueryOptions())
                ' CStr of the defaults gives 1 and 100 on this line and the next. No range check
                ' is made, so zero or negative values are written unchanged.
                _queryBuilder.Append(ResourceStrings.StartRowStart() + CStr(_startRow) + ResourceStrings.StartRowEnd())
                _queryBuilder.Append(ResourceStrings.RowLimitStart() + CStr(_rowLimit) + ResourceStrings.RowLimitEnd())
                ' Convert.ToString gives True or False and ToLower turns it into true or false,
                ' the form used for every flag below. With the base defaults this line writes
                ' false and the six that follow write true.
                _queryBuilder.Append(ResourceStrings.TrimDuplicatesStart() + Convert.ToString(_trimDuplicates).ToLower() + ResourceStrings.TrimDuplicatesEnd())
                _queryBuilder.Append(ResourceStrings.EnableStemmingStart() + Convert.ToString(_enableStemming).ToLower() + ResourceStrings.EnableStemmingEnd())
                _queryBuilder.Append(ResourceStrings.EnablePersonalizationStart() + Convert.ToString(_enablePersonalization).ToLower() + ResourceStrings.EnablePersonalizationEnd())
                _queryBuilder.Append(ResourceStrings.SortByRelevanceStart() + Convert.ToString(_sortByRelevance).ToLower() + ResourceStrings.SortByRelevanceEnd())
                _queryBuilder.Append(ResourceStrings.EnableQueryRulesStart() + Convert.ToString(_enableQueryRules).ToLower() + ResourceStrings.EnableQueryRulesEnd())
                _queryBuilder.Append(ResourceStrings.EnableHighlightingStart() + Convert.ToString(_enableHighlighting).ToLower() + ResourceStrings.EnableHighlightingEnd())
                _queryBuilder.Append(ResourceStrings.EnableBestBetsStart() + Convert.ToString(_enableBestBets).ToLower() + ResourceStrings.EnableBestBetsEnd())

                'Adds the property list
                _queryBuilder.Append(_xmlFilter)

                ' The property list appended just above therefore sits inside the packet, after
                ' all option elements and before this closing marker. An empty or Nothing
                ' XmlFilter leaves nothing between them.
                _queryBuilder.Append(ResourceStrings.QueryPacketEnd())
            Catch ex As Exception
                ' Failures are logged with only the exception message and swallowed. The builder
                ' keeps whatever was appended before the failing step.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.RankedSearchQueryError(), ResourceStrings.ModuleName(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Gets the label of the search result type.
        ''' </summary>
        Public Function GetResultTypeLabel() As String
            ' Unmatched types such as AllResults fall through to String.Empty.
            Dim resultTypeQueryString = String.Empty
            Select Case _resultType
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Announcements
                    resultTypeQueryString = ResourceStrings.AnnouncementsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Contacts
                    resultTypeQueryString = ResourceStrings.ContactsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.GenericList
                    resultTypeQueryString = ResourceStrings.GenericListType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.DocumentLibrary
                    resultTypeQueryString = ResourceStrings.DocumentLibraryType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.DataConnectionLibrary
                    resultTypeQueryString = ResourceStrings.DataConnectionLibraryType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.DiscussionBoard
                    resultTypeQueryString = ResourceStrings.DiscussionBoardType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.AllDocuments
                    ' AllDocuments, ExcelDocuments, PowerPointPresentation and WordDocuments use
                    ' ranked-specific resources. Every other case uses the same resource as
                    ' FormattedSearchQuery.
                    resultTypeQueryString = ResourceStrings.RankedAllDocumentsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Events
                    resultTypeQueryString = ResourceStrings.EventsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ExcelDocuments
                    resultTypeQueryString = ResourceStrings.RankedExcelDocumentsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.FormLibrary
                    resultTypeQueryString = ResourceStrings.FormLibraryType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Issues
                    resultTypeQueryString = ResourceStrings.IssuesType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.KPIList
                    resultTypeQueryString = ResourceStrings.KPIListType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Links
                    resultTypeQueryString = ResourceStrings.LinksType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.PictureLibrary
                    resultTypeQueryString = ResourceStrings.PictureLibraryType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.PowerPointPresentation
                    resultTypeQueryString = ResourceStrings.RankedPowerPointPresentationType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ProjectTasks
                    resultTypeQueryString = ResourceStrings.ProjectTasksType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Report
                    resultTypeQueryString = ResourceStrings.ReportType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Survey
                    resultTypeQueryString = ResourceStrings.SurveyType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Tasks
                    resultTypeQueryString = ResourceStrings.TasksType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.WikiPageLibrary
                    resultTypeQueryString = ResourceStrings.WikiPageLibraryType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.WordDocuments
                    resultTypeQueryString = ResourceStrings.RankedWordDocumentsType()
            End Select
            Return resultTypeQueryString
        End Function

        ''' <summary>
        ''' Shadows the base XmlFilter, yet both read and write the same protected field. The value
        ''' is the same whether the query is reached as RankedSearchQuery or as SearchQueryBase.
        ''' </summary>
        Public Shadows Property XmlFilter() As String
            Get
                Return _xmlFilter
            End Get
            Set(value As String)
                ' Assigning replaces the generated list for all later builds. Nothing is accepted,
                ' and StringBuilder.Append then adds no text for it.
                _xmlFilter = value
            End Set
        End Property

    End Class
End Namespace
