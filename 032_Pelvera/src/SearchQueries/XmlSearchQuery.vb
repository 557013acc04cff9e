' Builds an XML query packet for a plain query and attaches a fixed list of five property
' elements. As in RankedSearchQuery, the constructor serializes the list once into _xmlFilter.
' BuildSearchQuery appends that list after the paging values and seven lower-cased flags, just
' before the closing packet marker. It uses the general query start and query text resources and
' adds no ranked options block.
Imports System.Xml.Linq
Imports SharePointDefinition

Namespace SearchQueries
    Public Class XmlSearchQuery
        Inherits SearchQueryBase

        Public Sub New(ByVal connectionContext As SiteManagement.SharePointWeb, ByVal queryOptions As SearchServiceClient)
            ' The base constructor runs first and clears _xmlFilter, which this constructor then
            ' overwrites.
            MyBase.New(connectionContext, queryOptions)
            ' Names are created in the empty namespace, so the serialized elements carry no xmlns
            ' attribute.
            Dim xname = XNamespace.Get("").GetName(ResourceStrings.PropertiesElement())
            Dim refName = XNamespace.Get("").GetName(ResourceStrings.PropertyElement())
            Dim attName = XNamespace.Get("").GetName(ResourceStrings.NameAttribute())

            ' Five children in the order written, each with a name attribute and empty content, so
            ' each is written with a start and an end tag. The list is serialized with indentation
            ' once and reused by every build until XmlFilter is reassigned.
            Dim filterElement = New XElement(xname,
                    New XElement(refName, New XAttribute(attName, ResourceStrings.XmlQueryProperty1()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.XmlQueryProperty2()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.XmlQueryProperty3()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.XmlQueryProperty4()), ""),
                    New XElement(refName, New XAttribute(attName, ResourceStrings.XmlQueryProperty5()), "")
                    )

            _xmlFilter = filterElement.ToString()
        End Sub

        ''' <summary>
        ''' Builds the search query.
        ''' </summary>
        Protected Friend Overrides Sub BuildSearchQuery()
            Try
                ' A fresh builder each call keeps repeated builds from stacking text.
                _queryBuilder = New System.Text.StringBuilder()

                _queryBuilder.Append(ResourceStrings.QueryPacketStart())
                _queryBuilder.Append(ResourceStrings.QueryStart())
                _queryBuilder.Append(ResourceStrings.QueryTextStart())
                ' Escaping turns markup characters into entities, so a&b is written as a&amp;b. A
                ' Nothing search text leaves only the end marker.
                _queryBuilder.Append(System.Security.SecurityElement.Escape(_searchText) + ResourceStrings.QueryTextEnd())
                _queryBuilder.Append(ResourceStrings.QueryContextEnd())
                ' Paging values are written as plain digits, 1 and 100 by default, followed by
                ' seven flags written as lower-case true or false.
                _queryBuilder.Append(ResourceStrings.StartRowStart() + CStr(_startRow) + ResourceStrings.StartRowEnd())
                _queryBuilder.Append(ResourceStrings.RowLimitStart() + CStr(_rowLimit) + ResourceStrings.RowLimitEnd())
                _queryBuilder.Append(ResourceStrings.TrimDuplicatesStart() + Convert.ToString(_trimDuplicates).ToLower() + ResourceStrings.TrimDuplicatesEnd())
                _queryBuilder.Append(ResourceStrings.EnableStemmingStart() + Convert.ToString(_enableStemming).ToLower() + ResourceStrings.EnableStemmingEnd())
                _queryBuilder.Append(ResourceStrings.EnablePersonalizationStart() + Convert.ToString(_enablePersonalization).ToLower() + ResourceStrings.EnablePersonalizationEnd())
                _queryBuilder.Append(ResourceStrings.SortByRelevanceStart() + Convert.ToString(_sortByRelevance).ToLower() + ResourceStrings.SortByRelevanceEnd())
                _queryBuilder.Append(ResourceStrings.EnableQueryRulesStart() + Convert.ToString(_enableQueryRules).ToLower() + ResourceStrings.EnableQueryRulesEnd())
                _queryBuilder.Append(ResourceStrings.EnableHighlightingStart() + Convert.ToString(_enableHighlighting).ToLower() + ResourceStrings.EnableHighlightingEnd())
                _queryBuilder.Append(ResourceStrings.EnableBestBetsStart() + Convert.ToString(_enableBestBets).ToLower() + ResourceStrings.EnableBestBetsEnd())
                ' The stored list, or a replacement set through XmlFilter, goes last inside the
                ' packet.
                _queryBuilder.Append(_xmlFilter)
                _queryBuilder.Append(ResourceStrings.QueryPacketEnd())
            Catch ex As Exception
                ' Logs the message and swallows the exception, leaving a partly filled builder.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.XmlSearchQueryError(), ResourceStrings.ModuleName(), ex.Message)
            End Try
        End Sub
    End Class
End Namespace
