' Builds an XML query packet whose query text is a full-text SQL SELECT over scope(), optionally
' narrowed by a result-type predicate and followed by range and flag elements. BuildSearchQuery
' replaces the shared _xmlString builder using the fields inherited from Query, and calls the
' private GetResultType for the predicate of the current ResultType. The packet reflects the
' settings at the time of the call, so it must be rebuilt after any setting changes.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting
Imports System.Text

Namespace Pelvera.SharePoint.Remoting.Search
    ''' <summary>
    ''' Represents query string in query language.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FullTextSqlQuery
        Inherits Query

        Public Sub New(ByVal web As SPWeb, ByVal searchservice As SearchService)
            MyBase.New(web, searchservice)
        End Sub

        ''' <summary>
        ''' Builds the search query.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend Overrides Sub BuildSearchQuery()
            ' Any exception is logged with its message and swallowed, which leaves _xmlString
            ' partly built; the caller gets no signal beyond the log.
            Try
                _xmlString = New System.Text.StringBuilder
                _xmlString.Append("<?xml version='1.0' encoding='utf-8' ?>")
                _xmlString.Append("<QueryPacket xmlns='urn:Microsoft.Search.Query' Revision='1000'><Query domain='QDomain'><SupportedFormats><Format>urn:Microsoft.Search.Response.Document.Document</Format></SupportedFormats><Context>")
                _xmlString.Append("<QueryText type='MSSQLFT'>")
                ' Null, empty or whitespace query text selects everything in scope() with no WHERE
                ' clause, so a result-type filter added later has to open its own WHERE.
                If (String.IsNullOrWhiteSpace(_queryString)) Then
                    _xmlString.Append("Select title,path,description,contentclass,author,lastmodifiedtime from scope()")
                Else
                    ' The whole SELECT, not only the user text, is XML-escaped, so apostrophes and
                    ' angle brackets become entities inside QueryText. The user text is wrapped in
                    ' parentheses so that its own OR terms stay grouped ahead of any AND added
                    ' below.
                    _xmlString.Append(System.Security.SecurityElement.Escape("Select title,path,description,contentclass,author,lastmodifiedtime from scope() where (" & _queryString & ")"))
                End If
                ' AllResults skips filtering, and any other type whose GetResultType result is
                ' empty or whitespace adds nothing either.
                If _searchResultType <> SearchResultType.AllResults Then
                    Dim filterQuery As String = GetResultType()
                    If (Not String.IsNullOrWhiteSpace(filterQuery)) Then
                        ' The connector depends on whether a WHERE already exists. With
                        ' QueryString CONTAINS('budget') and ResultType Tasks the text reads
                        ' ...where (CONTAINS(&apos;budget&apos;)) AND
                        ' (ContentClass='STS_ListItem_Tasks') ORDER BY "Rank" DESC. With no query
                        ' text it reads ...from scope() WHERE ContentClass='STS_ListItem_Tasks'
                        ' ORDER BY "Rank" DESC.
                        If (String.IsNullOrWhiteSpace(_queryString)) Then
                            _xmlString.Append(" WHERE " & filterQuery)
                        Else
                            _xmlString.Append(" AND (" & filterQuery & ")")
                        End If
                    End If
                End If

                ' Ordering by rank is appended whether or not a WHERE clause was added.
                _xmlString.Append(" ORDER BY ""Rank"" DESC")

                _xmlString.Append("</QueryText></Context>")
                ' StartAt and Count take _startAt and _rowLimit as given, 1 and 100 by default
                ' from Query, and no range check is made here.
                _xmlString.Append("<Range><StartAt>" & _startAt & "</StartAt>")
                _xmlString.Append("<Count>" & _rowLimit & "</Count></Range>")
                ' Convert.ToString on a Boolean gives True or False, and ToLower turns that into
                ' the lowercase true or false these elements carry.
                _xmlString.Append("<EnableStemming>" + Convert.ToString(_enableStemming).ToLower() + "</EnableStemming>")
                _xmlString.Append("<TrimDuplicates>" + Convert.ToString(_trimDuplicates).ToLower() + "</TrimDuplicates>")
                _xmlString.Append("<IncludeRelevanceResults>" + Convert.ToString(_includeRelevanceResults).ToLower() + "</IncludeRelevanceResults>")
                _xmlString.Append("<IgnoreAllNoiseQuery>" + Convert.ToString(_ignoreAllNoiseQuery).ToLower() + "</IgnoreAllNoiseQuery>")
                _xmlString.Append("<ImplicitAndBehavior>" + Convert.ToString(_implicitAndBehaviour).ToLower() + "</ImplicitAndBehavior>")
                _xmlString.Append("<IncludeSpecialTermResults>" + Convert.ToString(_includeSpecialTermResults).ToLower() + "</IncludeSpecialTermResults>")
                _xmlString.Append("<IncludeHighConfidenceResults>" + Convert.ToString(_includeHighConfidenceResults).ToLower() + "</IncludeHighConfidenceResults>")
                _xmlString.Append("</Query></QueryPacket>")
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("FullTextSqlQuery", "BuildSearchQuery", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Get the Result Type filter query.
        ''' </summary>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Private Function GetResultType() As String
            ' Returns a SQL predicate for the current ResultType, or an empty string for
            ' AllResults and any value without a case. Types with several extensions join
            ' comparisons with OR and no outer parentheses; BuildSearchQuery adds parentheses when
            ' it joins them with AND.
            Dim filterString As String = String.Empty
            Select Case _searchResultType
                Case SearchResultType.Announcements
                    filterString = "ContentClass='STS_ListItem_Announcements'"
                Case SearchResultType.Contacts
                    filterString = "ContentClass='STS_ListItem_Contacts'"
                Case SearchResultType.CustomList
                    filterString = "ContentClass='STS_ListItem_GenericList'"
                Case SearchResultType.DataConnectionFiles
                    filterString = "ContentClass='STS_ListItem_DataConnectionLibrary'"
                Case SearchResultType.DataSourceFiles
                    filterString = "ContentClass='STS_List_DataConnectionLibrary'"
                Case SearchResultType.Discussions
                    filterString = "ContentClass='STS_ListItem_DiscussionBoard'"
                Case SearchResultType.DocumentSite
                    filterString = "IsDocument=1"
                Case SearchResultType.Events
                    filterString = "ContentClass='STS_ListItem_Events'"
                Case SearchResultType.ExcelFiles
                    filterString = "FileExtension='xls' OR FileExtension='xlsx' OR FileExtension='xlsm' OR FileExtension='xlsb' OR FileExtension='ods'"
                Case SearchResultType.FileShares
                    filterString = "ContentClass='STS_ListItem_DocumentLibrary'"
                Case SearchResultType.Issues
                    filterString = "ContentClass='STS_ListItem_IssueTracking'"
                Case SearchResultType.ManageSites
                    filterString = "ContentClass='STS_ListItem_432'"
                Case SearchResultType.Links
                    filterString = "ContentClass='STS_ListItem_Links'"
                Case SearchResultType.Pictures
                    filterString = "ContentClass='STS_ListItem_PictureLibrary'"
                Case SearchResultType.PowerPointFiles
                    filterString = "FileExtension='ppt' OR FileExtension='pptx' OR FileExtension='pptm' OR FileExtension='odp'"
                Case SearchResultType.ProjectTasks
                    filterString = "ContentClass='STS_ListItem_GanttTasks'"
                Case SearchResultType.SiteManagement
                    filterString = "ContentClass='STS_ListItem_433'"
                Case SearchResultType.Surveys
                    filterString = "ContentClass='STS_ListItem_Survey'"
                Case SearchResultType.Tasks
                    filterString = "ContentClass='STS_ListItem_Tasks'"
                Case SearchResultType.WebPages
                    filterString = "ContentClass='STS_ListItem_WebPageLibrary'"
                Case SearchResultType.WordDocuments
                    filterString = "FileExtension='doc' OR FileExtension='docx' OR FileExtension='dot' OR FileExtension='docm' OR FileExtension='odt'"
            End Select
            Return filterString
        End Function
    End Class
End Namespace
