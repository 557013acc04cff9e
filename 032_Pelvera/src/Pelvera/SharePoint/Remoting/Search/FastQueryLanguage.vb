' Builds a FAST-style search request as a flat parameter string instead of an XML packet, and maps
' result types to FAST filter expressions. BuildSearchQuery reads the paging and flag fields
' inherited from Query and replaces the shared _xmlString builder, which Query exposes through
' XmlString. It must run after QueryString and the flags are set, because later changes show up
' only when it runs again. GetResultType returns one filter clause for each listed
' SearchResultType value.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting
Imports System.Text

Namespace Pelvera.SharePoint.Remoting.Search

    ''' <summary>
    ''' Represents a FAST query for searching sharepoint.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FastQueryLanguage
        Inherits Query

        Public Sub New(ByVal web As SPWeb, ByVal searchservice As SearchService)
            MyBase.New(web, searchservice)
        End Sub

        ''' <summary>
        ''' Builds the search query for KQL.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend Overrides Sub BuildSearchQuery()
            ' Any exception is logged with its message under the KQL label and is not rethrown, so
            ' the caller sees no error and _xmlString holds whatever was appended before the
            ' failure.
            Try
                ' A new builder is made on each call, so repeated calls never pile up parameters
                ' from earlier builds.
                _xmlString = New System.Text.StringBuilder
                ' The query text goes first, as given and without escaping, and a null text
                ' appends nothing. With the defaults and query text sales the result is
                ' sales&selectproperties='Title,Path,Description,contentclass,LastModifiedTime,Author'&startrow=1&rowlimit=100&enablestemming='False'&trimduplicates='True'&ignoreallnoisequery='True'.
                _xmlString.Append(_queryString)
                _xmlString.Append("&selectproperties='Title,Path,Description,contentclass,LastModifiedTime,Author'")
                _xmlString.Append("&startrow=" & _startAt)
                _xmlString.Append("&rowlimit=" & _rowLimit)
                ' AppendFormat formats Booleans through Boolean.ToString, so they appear
                ' capitalized as True or False inside single quotes, unlike the lowercase values
                ' the XML-building query classes write.
                _xmlString.AppendFormat("&enablestemming='{0}'", _enableStemming)
                _xmlString.AppendFormat("&trimduplicates='{0}'", _trimDuplicates)
                _xmlString.AppendFormat("&ignoreallnoisequery='{0}'", _ignoreAllNoiseQuery)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("KQL", "BuildSearchQuery", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Returns FAST query for Result Type.
        ''' </summary>
        ''' <returns>string</returns>
        ''' <remarks></remarks>
        Function GetResultType() As String
            ' Starts empty, so SearchResultType values without a case, AllResults among them,
            ' yield an empty string.
            Dim filterString As String = String.Empty
            Select Case _searchResultType
                Case SearchResultType.Announcements
                    filterString = "contentclass:STS_ListItem_Announcements"
                Case SearchResultType.Contacts
                    filterString = "contentclass:STS_ListItem_Contacts"
                Case SearchResultType.CustomList
                    filterString = "contentclass:STS_ListItem_GenericList"
                Case SearchResultType.DataConnectionFiles
                    filterString = "contentclass:STS_ListItem_DataConnectionLibrary"
                Case SearchResultType.DataSourceFiles
                    filterString = "contentclass:STS_List_DataConnectionLibrary"
                Case SearchResultType.Discussions
                    filterString = "contentclass:STS_ListItem_DiscussionBoard"
                Case SearchResultType.DocumentSite
                    filterString = "IsDocument:equals(""1"")"
                Case SearchResultType.Events
                    filterString = "contentclass:STS_ListItem_Events"
                Case SearchResultType.ExcelFiles
                    ' File-type cases match on extension with a FAST OR list instead of
                    ' contentclass; here that is xls, xlsx, xlsm, xlsb and ods.
                    filterString = "FileExtension:OR(xls,xlsx,xlsm,xlsb,ods)"
                Case SearchResultType.FileShares
                    filterString = "contentclass:STS_ListItem_DocumentLibrary"
                Case SearchResultType.Issues
                    filterString = "contentclass:STS_ListItem_IssueTracking"
                Case SearchResultType.ManageSites
                    filterString = "contentclass:STS_ListItem_432"
                Case SearchResultType.Links
                    filterString = "contentclass:STS_ListItem_Links"
                Case SearchResultType.Pictures
                    filterString = "contentclass:STS_ListItem_PictureLibrary"
                Case SearchResultType.PowerPointFiles
                    filterString = "FileExtension:OR(ppt,pptx,pptm,odp)"
                Case SearchResultType.ProjectTasks
                    filterString = "contentclass:STS_ListItem_GanttTasks"
                Case SearchResultType.SiteManagement
                    filterString = "contentclass:STS_ListItem_433"
                Case SearchResultType.Surveys
                    filterString = "contentclass:STS_ListItem_Survey"
                Case SearchResultType.Tasks
                    filterString = "contentclass:STS_ListItem_Tasks"
                Case SearchResultType.WebPages
                    filterString = "contentclass:STS_ListItem_WebPageLibrary"
                Case SearchResultType.WordDocuments
                    filterString = "FileExtension:OR(doc,docx,dot,docm,odt)"
            End Select
            Return filterString
        End Function
    End Class
End Namespace
