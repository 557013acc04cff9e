' Adds remote-facing helpers to FieldDefinition: a query through the Lists web service proxy that
' filters the list on this field, a lookup of a web ID to use as an object key, and cloning
' through the copy constructor. The query builds its query, view-fields and options nodes from
' resource strings and the field's Name, and it takes its outcome from a SOAP fault's detail. The
' key lookup follows one of two paths depending on the site version's jkm.
Imports System.Xml
Imports System.Web
Imports System.Web.Services.Protocols
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.ListManagement

Namespace SiteManagement
    Partial Public Class FieldDefinition
        Implements IRemoteObject, ICloneable, ICopyable(Of FieldDefinition, FieldCreateSchema, FieldCreateSchema)

        ''' <summary>
        ''' Result is True only when the call raises a SoapException whose detail's last child has
        ''' text equal to hqp. A call that returns normally, or any other error, leaves it False.
        ''' </summary>
        Friend Function HasRemoteFolderContent() As Boolean
            Dim result As Boolean = False
            Dim listsService As Lists = Nothing
            Dim errorMessage As String = String.Empty
            Dim encodedQuery As String = String.Empty
            Dim queryValue As String = ResourceStrings.jwe()
            Dim itemValue As String = ResourceStrings.eds()
            Try
                Dim queryDocument As XmlDocument = New XmlDocument()
                Dim resultDocument As XmlDocument = New XmlDocument()
                ' The query value is HTML-encoded before it is joined into the query's inner XML,
                ' so markup characters in it cannot change the XML structure.
                encodedQuery = HttpUtility.HtmlEncode(queryValue)
                Dim xmlDQuery As XmlNode = queryDocument.CreateElement(ResourceStrings.goo())
                xmlDQuery.InnerXml = ResourceStrings.hqk() + Me.Name + ResourceStrings.hgl() + encodedQuery + ResourceStrings.ggn()
                Dim xmlViewFields As XmlNode = queryDocument.CreateElement(ResourceStrings.got())
                xmlViewFields.InnerXml = ResourceStrings.hfv()
                Dim xmlQueryOptions As XmlNode = queryDocument.CreateElement(ResourceStrings.gkx())
                xmlQueryOptions.InnerXml = ResourceStrings.hql()

                ' Get the items based on the query.
                listsService = New Lists()
                ' The service URL is the site URL plus the ή resource string. The proxy uses the
                ' connection's credentials and then gets the connection's SOAP authentication
                ' applied.
                listsService.Url = (ListContext.Context.SiteUrl + ResourceStrings.ή())

                listsService.Credentials = (ListContext.Context.SiteConnection.Credentials)
                ListContext.Context.SiteConnection.ApplySoapAuthentication(listsService, ListContext.Context.SiteUrl)
                Dim itemsNode As XmlNode = listsService.GetListItems(ListContext.ListId.ToString(), Nothing, xmlDQuery, xmlViewFields, queryValue, xmlQueryOptions, Nothing)

                ' The returned node is prefixed with hfw before parsing, and only the first child
                ' of the hfx element is read.
                resultDocument.LoadXml(ResourceStrings.hfw() + itemsNode.OuterXml)
                Dim xmlElementRows As XmlElement = resultDocument.DocumentElement(ResourceStrings.hfx())

                For Each rowElement As XmlElement In xmlElementRows.ChildNodes
                    itemValue = rowElement.Attributes(ResourceStrings.gks()).Value
                    Exit For
                Next
            Catch ex As System.Web.Services.Protocols.SoapException
                ' The fault text, the display name and the query value are logged before the last
                ' detail child is checked.
                errorMessage = ex.Detail.InnerText + ResourceStrings.fyw() + DisplayName2 + ResourceStrings.hqm() + queryValue + ResourceStrings.egb()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hqn(), ResourceStrings.hqo(), errorMessage)
                Dim x As XmlElement = ex.Detail.LastChild
                If (Not x Is Nothing) Then
                    Dim message As String = x.InnerText
                    If (message = ResourceStrings.hqp()) Then
                        result = True
                    End If
                End If
            Catch ex As Exception
                result = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hqn(), ResourceStrings.hqo(), ex.Message)
            Finally
                ' The proxy is disposed on every path, including after either catch.
                If (listsService IsNot Nothing) Then
                    listsService.Dispose()
                    listsService = Nothing
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' When jkm is 2 or more, the passed web is ignored; the key is the WebId of the web that
        ''' ModernCollector.tj returns for the site URL, or empty when it returns none. Otherwise
        ''' the method follows RootWeb links upward: a web W whose RootWeb R has no RootWeb gives
        ''' R's WebId. Any exception gives an empty string.
        ''' </summary>
        Friend Function ResolveObjectKey(ByVal web As SharePointWeb) As String
            Dim objectKey As String
            Try
                If (Site.Version.jkm >= 2) Then
                    Dim currentWeb As SharePointWeb = SiteConnection.ModernCollector.tj(Site.SiteUrl)
                    If (currentWeb Is Nothing) Then
                        Return String.Empty
                    End If
                    objectKey = currentWeb.WebId.ToString()
                Else
                    If (web.RootWeb Is Nothing) Then
                        objectKey = web.WebId.ToString()
                    Else
                        objectKey = ResolveObjectKey(web.RootWeb)
                    End If
                End If
            Catch ex As Exception
                objectKey = String.Empty
            End Try

            Return objectKey
        End Function

        ''' <summary>
        ''' Returns a new FieldDefinition built from this one by the copy constructor.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As FieldDefinition = New FieldDefinition(Me)
            Return copy
        End Function
    End Class
End Namespace
