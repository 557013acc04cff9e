' Builds an XML query packet for a keyword search: escaped keyword text typed STRING, then range
' and flag elements and the list of properties to return. The constructor seeds ViewFields with a
' fixed property list. BuildSearchQuery replaces the shared _xmlString builder from the current
' field values, so it must be called again after any setting changes.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting
Imports System.Text

Namespace Pelvera.SharePoint.Remoting.Search

    ''' <summary>
    ''' Represents a keyword query for searching sharepoint.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class KeywordQuery : Inherits Query

        ''' <summary>
        ''' Creates a new instance of KeywordQuery.
        ''' </summary>
        ''' <param name="web">SPWeb</param>
        ''' <param name="searchservice">SearchService</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal web As SPWeb, ByVal searchservice As SearchService)
            ' The base constructor first sets ViewFields to an empty string, so the assignment
            ' below must come after it to take effect.
            MyBase.New(web, searchservice)
            ' ToString serializes the XML literal into a Properties element naming TITLE, PATH,
            ' CONTENTCLASS, AUTHOR and LASTMODIFIEDTIME; callers can replace this text through
            ' ViewFields before building.
            ViewFields = <Properties>
                             <Property name="TITLE"></Property>
                             <Property name="PATH"></Property>
                             <Property name="CONTENTCLASS"></Property>
                             <Property name="AUTHOR"></Property>
                             <Property name="LASTMODIFIEDTIME"></Property>
                         </Properties>.ToString()
        End Sub

        ''' <summary>
        ''' Builds the search query for KQL.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend Overrides Sub BuildSearchQuery()
            ' Exceptions are logged with their message and not rethrown, leaving _xmlString as far
            ' as it got.
            Try
                _xmlString = New System.Text.StringBuilder
                _xmlString.Append("<?xml version='1.0' encoding='utf-8' ?>")
                _xmlString.Append("<QueryPacket xmlns='urn:Microsoft.Search.Query' Revision='1000'><Query domain='QDomain'><SupportedFormats><Format>urn:Microsoft.Search.Response.Document.Document</Format></SupportedFormats><Context>")
                ' Keyword text goes in XML-escaped with type STRING. This style adds no result-type
                ' filter.
                _xmlString.Append("<QueryText type='STRING'>" + System.Security.SecurityElement.Escape(_queryString) + "</QueryText>")
                _xmlString.Append("</Context>")
                ' Paging comes from _startAt and _rowLimit, which are 1 and 100 unless changed.
                ' The flags are lowercased from Boolean text, so a default packet carries
                ' EnableStemming false and TrimDuplicates true.
                _xmlString.Append("<Range><StartAt>" & _startAt & "</StartAt>")
                _xmlString.Append("<Count>" & _rowLimit & "</Count></Range>")
                _xmlString.Append("<EnableStemming>" + Convert.ToString(_enableStemming).ToLower() + "</EnableStemming>")
                _xmlString.Append("<TrimDuplicates>" + Convert.ToString(_trimDuplicates).ToLower() + "</TrimDuplicates>")
                _xmlString.Append("<IncludeRelevanceResults>" + Convert.ToString(_includeRelevanceResults).ToLower() + "</IncludeRelevanceResults>")
                _xmlString.Append("<IgnoreAllNoiseQuery>" + Convert.ToString(_ignoreAllNoiseQuery).ToLower() + "</IgnoreAllNoiseQuery>")
                _xmlString.Append("<ImplicitAndBehavior>" + Convert.ToString(_implicitAndBehaviour).ToLower() + "</ImplicitAndBehavior>")
                _xmlString.Append("<IncludeSpecialTermResults>" + Convert.ToString(_includeSpecialTermResults).ToLower() + "</IncludeSpecialTermResults>")
                _xmlString.Append("<IncludeHighConfidenceResults>" + Convert.ToString(_includeHighConfidenceResults).ToLower() + "</IncludeHighConfidenceResults>")
                ' ViewFields is appended as raw XML without escaping, so it must be a well-formed
                ' fragment; it ends up inside Query after the flag elements.
                _xmlString.Append(ViewFields)
                _xmlString.Append("</Query></QueryPacket>")
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("KeywordQuery", "BuildSearchQuery", ex.Message)
            End Try
        End Sub

    End Class

End Namespace
