' Builds an XML query packet whose query text joins the escaped search text with an optional
' result type condition, both taken from scoped resources. BuildSearchQuery picks one of three
' shapes of query text, depending on whether the search text is blank and whether the result type
' maps to a label. It then appends the paging values and seven lower-cased Boolean flags. No
' property list is appended, so the XmlFilter value has no effect on this query. The private
' GetResultTypeLabel supplies the condition text and is read only during a build.
Imports SharePointDefinition
Imports Pelvera.Windows.Application.Logging

Namespace SearchQueries
    ''' <summary>
    ''' Builds a search query that combines the search text with a result type condition.
    ''' </summary>
    Public Class ScopedSearchQuery
        Inherits SearchQueryBase

        ''' <summary>
        ''' Initializes the search query.
        ''' </summary>
        Public Sub New(connectionContext As SiteManagement.SharePointWeb, queryOptions As SearchServiceClient)
            ' Only forwards to the base, so every option keeps its base default until its property
            ' is set.
            MyBase.New(connectionContext, queryOptions)
        End Sub

        ''' <summary>
        ''' Builds the search query.
        ''' </summary>
        Protected Friend Overrides Sub BuildSearchQuery()
            Try
                ' A fresh builder each call, so a rebuilt query never contains text from an
                ' earlier build.
                _queryBuilder = New System.Text.StringBuilder()
                _queryBuilder.Append(ResourceStrings.QueryPacketStart())
                _queryBuilder.Append(ResourceStrings.QueryStart())
                _queryBuilder.Append(ResourceStrings.ScopedQueryTextStart())

                'Adds the search text
                If String.IsNullOrWhiteSpace(_searchText) Then
                    ' Whitespace-only text counts as blank. A search text of three spaces writes
                    ' this resource and none of the spaces.
                    _queryBuilder.Append(ResourceStrings.ScopedEmptySearchText())
                Else
                    ' Escaping keeps markup characters as data, for example Q&A becomes Q&amp;A,
                    ' wrapped between the scoped start and term-end resources.
                    _queryBuilder.Append(ResourceStrings.ScopedSearchTextStart() & System.Security.SecurityElement.Escape(_searchText) & ResourceStrings.ScopedTermEnd())
                End If

                'Adds the result type for search
                If _resultType <> Pelvera.SharePoint.Remoting.Search.SearchResultType.AllResults Then
                    ' AllResults is excluded by the condition above. Any other type without a case
                    ' gets an empty label, and the check below then adds no condition.
                    Dim resultTypeLabel As String = GetResultTypeLabel()
                    If Not String.IsNullOrWhiteSpace(resultTypeLabel) Then
                        If String.IsNullOrWhiteSpace(_searchText) Then
                            ' With blank search text the condition stands alone, uses a different
                            ' start resource, and gets no term end. For example, a blank search
                            ' with Tasks writes the empty-text resource, then this start resource,
                            ' then the scoped Tasks label.
                            _queryBuilder.Append(ResourceStrings.ScopedResultTypeStart() & resultTypeLabel)
                        Else
                            ' With search text present, the condition is joined by the and-start
                            ' resource and closed by the term end. For example, report with Tasks
                            ' writes the escaped term followed by this combined condition.
                            _queryBuilder.Append(ResourceStrings.ScopedResultTypeAndStart() & resultTypeLabel & ResourceStrings.ScopedTermEnd())
                        End If
                    End If
                End If

                ' The closing elements come after every branch, so all three shapes end with the
                ' same markup.
                _queryBuilder.Append(ResourceStrings.ScopedQueryTextEnd())
                _queryBuilder.Append(ResourceStrings.ScopedQueryContextEnd())
                ' Paging and flag values follow the same order and lower-case true or false form
                ' as the other XML builders. With defaults this gives 1, 100, false, then six true
                ' values.
                _queryBuilder.Append(ResourceStrings.StartRowStart() & CStr(_startRow) & ResourceStrings.StartRowEnd())
                _queryBuilder.Append(ResourceStrings.RowLimitStart() & CStr(_rowLimit) & ResourceStrings.RowLimitEnd())
                _queryBuilder.Append(ResourceStrings.TrimDuplicatesStart() & Convert.ToString(_trimDuplicates).ToLower() & ResourceStrings.TrimDuplicatesEnd())
                _queryBuilder.Append(ResourceStrings.EnableStemmingStart() & Convert.ToString(_enableStemming).ToLower() & ResourceStrings.EnableStemmingEnd())
                _queryBuilder.Append(ResourceStrings.EnablePersonalizationStart() & Convert.ToString(_enablePersonalization).ToLower() & ResourceStrings.EnablePersonalizationEnd())
                _queryBuilder.Append(ResourceStrings.SortByRelevanceStart() & Convert.ToString(_sortByRelevance).ToLower() & ResourceStrings.SortByRelevanceEnd())
                _queryBuilder.Append(ResourceStrings.EnableQueryRulesStart() & Convert.ToString(_enableQueryRules).ToLower() & ResourceStrings.EnableQueryRulesEnd())
                _queryBuilder.Append(ResourceStrings.EnableHighlightingStart() & Convert.ToString(_enableHighlighting).ToLower() & ResourceStrings.EnableHighlightingEnd())
                _queryBuilder.Append(ResourceStrings.EnableBestBetsStart() & Convert.ToString(_enableBestBets).ToLower() & ResourceStrings.EnableBestBetsEnd())
                _queryBuilder.Append(ResourceStrings.QueryPacketEnd())
            Catch ex As Exception
                ' Logs only the message through the imported ErrorLog and does not rethrow, so
                ' QueryBuilder may hold a partial packet.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ScopedSearchQueryError(), ResourceStrings.ModuleName(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Defines search result type for search.
        ''' </summary>
        ''' <returns>Returns the result type condition.</returns>
        Private Function GetResultTypeLabel() As String
            ' Maps each listed type to its scoped resource. BuildSearchQuery never calls this with
            ' AllResults, and unlisted types return String.Empty.
            Dim resultTypeQueryString = String.Empty
            Select Case _resultType
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Announcements
                    resultTypeQueryString = ResourceStrings.ScopedAnnouncementsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Contacts
                    resultTypeQueryString = ResourceStrings.ScopedContactsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.GenericList
                    resultTypeQueryString = ResourceStrings.ScopedGenericListType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.DocumentLibrary
                    resultTypeQueryString = ResourceStrings.ScopedDocumentLibraryType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.DataConnectionLibrary
                    resultTypeQueryString = ResourceStrings.ScopedDataConnectionLibraryType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.DiscussionBoard
                    resultTypeQueryString = ResourceStrings.ScopedDiscussionBoardType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.AllDocuments
                    resultTypeQueryString = ResourceStrings.ScopedAllDocumentsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Events
                    resultTypeQueryString = ResourceStrings.ScopedEventsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ExcelDocuments
                    resultTypeQueryString = ResourceStrings.ScopedExcelDocumentsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.FormLibrary
                    resultTypeQueryString = ResourceStrings.ScopedFormLibraryType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Issues
                    resultTypeQueryString = ResourceStrings.ScopedIssuesType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.KPIList
                    resultTypeQueryString = ResourceStrings.ScopedKPIListType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Links
                    resultTypeQueryString = ResourceStrings.ScopedLinksType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.PictureLibrary
                    resultTypeQueryString = ResourceStrings.ScopedPictureLibraryType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.PowerPointPresentation
                    resultTypeQueryString = ResourceStrings.ScopedPowerPointPresentationType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ProjectTasks
                    resultTypeQueryString = ResourceStrings.ScopedProjectTasksType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Report
                    resultTypeQueryString = ResourceStrings.ScopedReportType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Survey
                    resultTypeQueryString = ResourceStrings.ScopedSurveyType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Tasks
                    resultTypeQueryString = ResourceStrings.ScopedTasksType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.WikiPageLibrary
                    resultTypeQueryString = ResourceStrings.ScopedWikiPageLibraryType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.WordDocuments
                    resultTypeQueryString = ResourceStrings.ScopedWordDocumentsType()
            End Select
            Return resultTypeQueryString

        End Function

    End Class
End Namespace
