' Builds a plain-text query instead of an XML packet. The search text comes first, followed by a
' separator, prefixed start-row and row-limit values, and three resource format strings filled
' with Boolean flags. Every setting comes from SearchQueryBase. Callers set properties, call
' BuildSearchQuery, and then read the text through QueryBuilder. GetResultTypeLabel maps the
' current result type to a resource label on its own and never touches the builder.
Imports SharePointDefinition

Namespace SearchQueries
    Public Class FormattedSearchQuery
        Inherits SearchQueryBase

        ''' <summary>
        ''' Passes both arguments to the base constructor, which also resets the XML filter to an
        ''' empty string. Nothing specific to this class is set.
        ''' </summary>
        Public Sub New(connectionContext As SiteManagement.SharePointWeb, queryOptions As SearchServiceClient)
            MyBase.New(connectionContext, queryOptions)
        End Sub

        ''' <summary>
        ''' Assigns a new StringBuilder on every call, so repeated builds never accumulate text. Any
        ''' StringBuilder a caller kept from an earlier build still holds the previous query.
        ''' </summary>
        Protected Friend Overrides Sub BuildSearchQuery()
            Try
                _queryBuilder = New System.Text.StringBuilder()
                ' The search text goes in as given, without the XML escaping applied elsewhere.
                ' StringBuilder.Append ignores a Nothing string, so an unset search text makes the
                ' query start directly with the separator.
                _queryBuilder.Append(_searchText)
                _queryBuilder.Append(ResourceStrings.FormattedQuerySeparator())
                ' CStr writes the Long without digit grouping. With the base defaults this line
                ' and the next write the two prefixes followed by 1 and 100.
                _queryBuilder.Append(ResourceStrings.FormattedStartRowPrefix() + CStr(_startRow))
                _queryBuilder.Append(ResourceStrings.FormattedRowLimitPrefix() + CStr(_rowLimit))
                ' AppendFormat inserts each Boolean through its default text, True or False with a
                ' capital letter, not the lower-cased form written by the XML builders. A format
                ' string that refers to an index above zero throws FormatException, which is
                ' caught below.
                _queryBuilder.AppendFormat(ResourceStrings.FormattedTrimDuplicates(), _trimDuplicates)
                _queryBuilder.AppendFormat(ResourceStrings.FormattedEnableStemming(), _enableStemming)
                _queryBuilder.AppendFormat(ResourceStrings.FormattedSortByRelevance(), _sortByRelevance)
            Catch ex As Exception
                ' Any exception is logged with only its message and is not rethrown, so after a
                ' failure QueryBuilder can hold a partly built query.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormattedSearchQueryError(),
                    ResourceStrings.ModuleName(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Gets the label of the search result type.
        ''' </summary>
        Public Function GetResultTypeLabel() As String
            ' Starts from String.Empty, so any result type without a case, such as AllResults,
            ' yields an empty label.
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
                    resultTypeQueryString = ResourceStrings.AllDocumentsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Events
                    resultTypeQueryString = ResourceStrings.EventsType()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ExcelDocuments
                    resultTypeQueryString = ResourceStrings.ExcelDocumentsType()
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
                    resultTypeQueryString = ResourceStrings.PowerPointPresentationType()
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
                    resultTypeQueryString = ResourceStrings.WordDocumentsType()
            End Select
            Return resultTypeQueryString
        End Function

    End Class
End Namespace
