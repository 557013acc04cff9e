' Copies items and web parts to a target SharePoint site and patches related XML and URLs.
' CreateWebPartWithProperties migrates an item through the connection's ModernCollector, restamps
' its dates and users, and retries under a longer name while the target reports the item already
' exists. AddWebPartToPage builds an authenticated web-part-pages service proxy, has
' ResourceLinkRewriter produce the web part XML, and places the part on the page. Callers read its
' outcome from the ByRef destinationItemType. Failures in AddWebPartToPage and
' SetNodeValueByAttribute are logged rather than thrown.
Option Compare Text

Imports System.Web.Services.Protocols
Imports c = Pelvera.SharePoint.Remoting.Schema
Imports SharePointDefinition

Namespace SiteManagement
Partial Public Class SharePointWeb
    Implements IDisposable, App.SharePointSync.IRemoteObject, Pelvera.SharePoint.Remoting.RequestManagement.ICopyable(Of SharePointWeb, c.XWebCreate, c.XWebUpdate)

    ''' <summary>
    ''' Returns the migrated item's path, and reports the migration status through the ByRef
    ''' newItemPath, which the retry loop reads.
    ''' </summary>
    Public Function CreateWebPartWithProperties(ByVal sourceWebSiteName As String, ByVal sourceListName As String, _
                        ByVal sourceItemPath As String, ByVal sourceItemName As String, _
                        ByVal sourceItemId As Integer, ByVal isFolder As Boolean, _
                        ByVal WebsiteName As String, ByVal strCreatedBy As String, _
                        ByVal strModifiedBy As String, ByVal strOwnerName As String, _
                        ByVal strCreatedDate As String, _
                        ByVal strModifiedDate As String, ByRef newItemPath As String) As String
        Dim itemPath As String = String.Empty
        ' Migration runs only when the edition value exceeds 1; otherwise nothing is sent and the
        ' empty itemPath is returned.
        If CInt(Version.Edition) > 1 Then
            'migrate the item meta-data to Target SharePoint server/s.
            itemPath = Connection.ModernCollector.MigrateItem(Me, sourceWebSiteName, sourceListName, sourceItemName, sourceItemPath, sourceItemId, isFolder, WebsiteName, newItemPath)
            'To update modified or created by,date information...
            If Not String.IsNullOrEmpty(strCreatedDate) Then
                ' When no modified date is given, the created date is used for both, so an item
                ' created "2020-01-05" with no modified date gets that value twice.
                Connection.ModernCollector.UpdateItemDates(itemPath, Connection, strCreatedDate, IIf(String.IsNullOrEmpty(strModifiedDate), strCreatedDate, strModifiedDate))
            End If
            If Not String.IsNullOrEmpty(strCreatedBy) Then
                ' Users are applied as given, while the properties call below receives trimmed
                ' names; in both calls an empty owner or modifier becomes Nothing.
                Connection.ModernCollector.UpdateItemUsers(itemPath, Connection, IIf(String.IsNullOrEmpty(strCreatedBy), Nothing, strCreatedBy), IIf(String.IsNullOrEmpty(strOwnerName), Nothing, strOwnerName), IIf(String.IsNullOrEmpty(strModifiedBy), Nothing, strModifiedBy))
                Connection.ModernCollector.UpdateItemProperties(itemPath, ResolvedUrl, Connection, strCreatedDate, If(String.IsNullOrEmpty(strCreatedBy), Nothing, strCreatedBy.Trim()), If(String.IsNullOrEmpty(strOwnerName), Nothing, strOwnerName.Trim()), If(String.IsNullOrEmpty(strModifiedBy), Nothing, strModifiedBy.Trim()))
            End If
            Dim newItemName As String = sourceItemName
            ' Each time MigrateItem reports the exists status, one more CopySuffix is appended, so
            ' the third attempt carries the suffix twice, and the dates and users are stamped
            ' again on the new path.
            While String.Equals(newItemPath, ResourceStrings.ItemExistsStatus(), StringComparison.InvariantCultureIgnoreCase)
                ' Cleared first, so the loop continues only if the retry itself reports the exists
                ' status again.
                newItemPath = String.Empty
                newItemName &= ResourceStrings.CopySuffix()
                itemPath = Connection.ModernCollector.MigrateItem(Me, sourceWebSiteName, sourceListName, newItemName, sourceItemPath, sourceItemId, isFolder, WebsiteName, newItemPath)
                If Not String.IsNullOrEmpty(strCreatedDate) Then
                    Connection.ModernCollector.UpdateItemDates(itemPath, Connection, strCreatedDate, IIf(String.IsNullOrEmpty(strModifiedDate), strCreatedDate, strModifiedDate))
                End If
                If Not String.IsNullOrEmpty(strCreatedBy) Then
                    Connection.ModernCollector.UpdateItemUsers(itemPath, Connection, IIf(String.IsNullOrEmpty(strCreatedBy), Nothing, strCreatedBy), IIf(String.IsNullOrEmpty(strOwnerName), Nothing, strOwnerName), IIf(String.IsNullOrEmpty(strModifiedBy), Nothing, strModifiedBy))
                    Connection.ModernCollector.UpdateItemProperties(itemPath, ResolvedUrl, Connection, strCreatedDate, If(String.IsNullOrEmpty(strCreatedBy), Nothing, strCreatedBy.Trim()), If(String.IsNullOrEmpty(strOwnerName), Nothing, strOwnerName.Trim()), If(String.IsNullOrEmpty(strModifiedBy), Nothing, strModifiedBy.Trim()))
                End If
            End While
            newItemName = String.Empty
        End If
        ' After any retries, this is the path from the last MigrateItem call.
        Return itemPath
    End Function

    ''' <summary>
    ''' The Object return is never assigned. The result is destinationItemType, which holds the page
    ''' URL, rewritten with the new web part's GUID when the part is hidden.
    ''' </summary>
    Public Function AddWebPartToPage(ByVal folderName As String, ByVal package As WebPartDescriptor, ByVal objSolution As SharePointWeb, ByRef destinationItemType As String) As Object
        Dim result As Boolean
        Dim webPartId As String
        'create the object of the latest webservice
        Dim webPartServiceObj As Pelvera.SharePoint.Remoting.WebPartPagesManagement.WebPartPagesWebService = Nothing
        destinationItemType = String.Empty
        webPartServiceObj = New Pelvera.SharePoint.Remoting.WebPartPagesManagement.WebPartPagesWebService()
        ' The service URL is derived from SiteUrl, and authentication is applied after the
        ' credentials are set, so both target this site.
        webPartServiceObj.Url = App.SharePointSync.SharePointConnection.BuildServiceUrl(SiteUrl, App.SharePointSync.SharePointConnection.ManagementType.WebPart)
        'set authentication cardentials
        webPartServiceObj.Credentials = Connection.Credentials
        Connection.ApplySoapAuthentication(webPartServiceObj, SiteUrl)
        webPartId = String.Empty
        ' Produces the web part XML and its id; a false result or an empty id skips the page
        ' update and logs the not-found message at the end.
        result = ResourceLinkRewriter.TryRewriteXml(package.ConnectionId, objSolution, Me, folderName, webPartId)
        Dim newWebpartStrGuid As Guid = Nothing
        ' Set before the try so a failed add still leaves the unmodified page URL for the caller.
        destinationItemType = package.PageUrl
        If result AndAlso Not String.IsNullOrEmpty(webPartId) Then
            Try
                'add webpart to web page using selected zone and index
                If (Not String.Equals(package.ZoneName, String.Empty)) AndAlso (Not String.Equals(package.PartTitle, String.Empty)) Then
                    ' PartTitle is parsed as the zone index; non-numeric text throws, and the
                    ' general catch logs it.
                    newWebpartStrGuid = webPartServiceObj.AddWebPartToZone(folderName, webPartId, Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared,
                                                       package.ZoneName, Integer.Parse(package.PartTitle))
                    If (package.IsHidden AndAlso Not String.IsNullOrEmpty(package.PageUrl)) Then
                        ' Swapping ContentId for the returned GUID makes a hidden part's page URL
                        ' point at the newly created instance.
                        destinationItemType = package.PageUrl.Replace(package.ContentId, newWebpartStrGuid.ToString())
                    End If
                Else
                    'add webpart to web page in sharePoint by default 
                    If (package.IsHidden) Then
                        ' Hidden parts with no zone or title go to the default zone at index 0 so
                        ' that a GUID comes back for the URL rewrite.
                        newWebpartStrGuid = webPartServiceObj.AddWebPartToZone(folderName, webPartId, Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared,
                                                                               ResourceStrings.DefaultZoneName(), 0)
                        If (Not String.IsNullOrEmpty(package.PageUrl)) Then
                            destinationItemType = package.PageUrl.Replace(package.ContentId, newWebpartStrGuid.ToString())
                        End If
                    Else
                        ' Visible parts with no zone use the plain add; its return is not kept, so
                        ' destinationItemType stays package.PageUrl.
                        webPartServiceObj.AddWebPart(folderName, webPartId, Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared)
                    End If
                End If
            Catch soapException As SoapException
                'throws the soap exception in to log file.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.AddWebPartError(), soapException.Detail.InnerText)
            Catch err As Exception
                'throws the exception in to log file.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.AddWebPartError(), err.Message)
            End Try
        Else
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.AddWebPartError(), ResourceStrings.WebPartNotFoundMessage(), webPartId)
        End If
    End Function

    ''' <summary>
    ''' Only the first node of the list is searched. Every child whose name attribute matches gets
    ''' the new text, so duplicates are all updated.
    ''' </summary>
    Public Shared Sub SetNodeValueByAttribute(ByVal emailTemplateNodes As Xml.XmlNodeList, ByVal nodeName As String, ByVal nodeNewValue As String)
        Try
            ' An empty list yields Nothing here, and the resulting exception is caught and logged.
            If Not emailTemplateNodes(0).ChildNodes Is Nothing Then
                For Each emailTemplateNode As Xml.XmlNode In emailTemplateNodes(0).ChildNodes
                    ' The match is case-sensitive despite Option Compare Text, because
                    ' String.Equals ignores that setting. A child lacking the name attribute
                    ' is skipped.
                    If (Not (emailTemplateNode.Attributes Is Nothing)) AndAlso (Not (emailTemplateNode.Attributes(ResourceStrings.NameAttribute()) Is Nothing)) AndAlso ((emailTemplateNode.Attributes(ResourceStrings.NameAttribute()).Value.Equals(nodeName))) Then
                        ' Children whose text is empty are left unchanged, even when the name
                        ' matches.
                        If Not emailTemplateNode.InnerText.Equals(String.Empty) Then
                            emailTemplateNode.InnerText = nodeNewValue
                        End If
                    End If
                Next
            End If
        Catch err As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SetNodeValueError(), err.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every match of the site-collection pattern from the URL and returns the remainder.
    ''' </summary>
    Private Function StripPattern(ByVal oldServicesUrl As String) As String
        Dim webServiceUrlString As String = System.Text.RegularExpressions.Regex.Replace(oldServicesUrl, ResourceStrings.SiteCollectionPattern(), "")

        Return webServiceUrlString
    End Function

End Class
End Namespace
