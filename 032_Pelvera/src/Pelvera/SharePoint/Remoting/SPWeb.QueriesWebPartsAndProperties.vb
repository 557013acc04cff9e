' Option Compare Text makes the = and <> operators on strings case-insensitive throughout this
' file, while String.Equals and Object.Equals calls stay ordinal. The class holds a web's metadata
' in private fields and exposes it as read-only properties; ID and several others load the
' metadata on first read, using an empty _ID as the "not yet loaded" marker.
' MigrateDefaultPageWebParts copies every web part on a source web's default.aspx to this web
' through the Web Part Pages SOAP service, repointing list references to the target list with the
' same title. Parts it cannot add are returned as WebpartDetails records holding zone and
' rewritten XML, which CreateFailedWebparts later resends one at a time. The delete and close
' methods pick SOAP or CSOM by the server version family, and the search factories hand out query
' objects only while a reachable search service is stored.
Option Compare Text

Imports System.Xml
Imports System.Web.Services.Protocols
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting
Partial Public Class SPWeb
    Implements IDisposable, Pelvera.SharePoint.Remoting.RequestManagement.IRemoteObject, Pelvera.SharePoint.Remoting.RequestManagement.ICopyable(Of SPWeb, Schema.XWebCreate, Schema.XWebUpdate)

#Region "#Internal Variables"
    Private _Title As String
    Private _InternalName As String
    Private _Url As String
    Private _Description As String
    Private _Language As Integer
    ''' <summary>
    ''' Rebuilt from RequestManager.VersionFamily on every read of Version, so it is not a stable
    ''' cache.
    ''' </summary>
    Private _Version As SPVersion
    Private _ClientContext As ClientContext
    Private _LCID As Integer
    Private _WebTemplate As String
    Private _SortOrder As UInt32
    Private _TimeZone As Integer
    ''' <summary>
    ''' Set to Nothing by ResetListCollection.
    ''' </summary>
    Private _SPListCollection As SPListCollection
    ''' <summary>
    ''' Guid.Empty here means the metadata has not been loaded; ID, HasUniqueSecurity, LCID,
    ''' WebTemplate, SortOrder and TimeZone call LoadWebMetadata while it stays empty.
    ''' </summary>
    Private _ID As Guid
    Private _HasUnqiqueSecurity As Boolean
    Private _IsPortalSubsite As Boolean
    Private _PermissionsXml As XmlDocument
    ''' <summary>
    ''' The three query factories return an object only when this field is set and reports
    ''' IsServiceAccessible.
    ''' </summary>
    Private _SearchService As Search.SearchService
    Private _WelcomePage As String
    Private _IsTreeViewEnabled As Boolean
    Private _IsQuickLaunchEnabled As Boolean
    Private _QuickLaunchNodes As List(Of NavigationNodes)
    Private _TopNavigationNodes As List(Of NavigationNodes)
    Private _UseSharedNavigation As Boolean
    Private _WelcomePageLibrary As String
#End Region

#Region "#Search Api"
    ''' <summary>
    ''' Builds a keyword query bound to this web and the stored _SearchService, and returns Nothing
    ''' when no service is stored or the stored one is not accessible.
    ''' </summary>
    Public Function CreateKeywordQuery(ByVal searchService As Search.SearchService) As Search.KeywordQuery
        If _SearchService IsNot Nothing AndAlso _SearchService.IsServiceAccessible Then
            Return New Search.KeywordQuery(Me, _SearchService)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same gate as CreateKeywordQuery, producing a full-text SQL query instead.
    ''' </summary>
    Public Function CreateFullTextSqlQuery(ByVal searchService As Search.SearchService) As Search.FullTextSqlQuery
        If _SearchService IsNot Nothing AndAlso _SearchService.IsServiceAccessible Then
            Return New Search.FullTextSqlQuery(Me, _SearchService)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same gate as CreateKeywordQuery, producing a FAST query language object instead.
    ''' </summary>
    Public Function CreateFastQueryLanguage(ByVal searchService As Search.SearchService) As Search.FastQueryLanguage
        If _SearchService IsNot Nothing AndAlso _SearchService.IsServiceAccessible Then
            Return New Search.FastQueryLanguage(Me, _SearchService)
        End If
        Return Nothing
    End Function
#End Region
    ''' <summary>
    ''' Summary -AddWebpart To Page if failed
    ''' </summary>
    Public Function CreateFailedWebparts(ByVal url As String, ByVal detail As WebpartDetails, ByVal sourceWeb As SPWeb, ByRef wikicontent As String)
        ' Cleared first so the ByRef result is empty if the proxy setup or ProcessWebParts throws
        ' before the wiki content is copied over.
        wikicontent = String.Empty
        Dim wService As WebPartPagesManagement.WebPartPagesWebService = Nothing
        wService = New Pelvera.SharePoint.Remoting.WebPartPagesManagement.WebPartPagesWebService
        ' The endpoint and credentials come from this web, so the retry always adds the part to a
        ' page on this web.
        wService.Url = HttpRequestManager.GetManagementUrl(Me.Url, HttpRequestManager.SPWebServiceManagementName.WebPart)
        wService.Credentials = Me.RequestManager.Credentials
        Me.RequestManager.AssociateCredentialConfiguration(wService, Me.Url)
        Dim PartDetails As String = String.Empty
        ' PartDetails comes back ByRef and is the markup actually sent to the service; both the
        ' Boolean result and a non-empty PartDetails are needed before anything is added.
        Dim Webpartstatus As Boolean = SPFile.ProcessWebParts(detail.Xml, sourceWeb, Me, url, PartDetails)
        Dim webid As New Guid
        ' Unless a storage-key replacement happens below, the caller receives the page's wiki
        ' content unchanged.
        wikicontent = detail.WikiContent
        If Webpartstatus AndAlso Not String.IsNullOrEmpty(PartDetails) Then
            Try
                ' Only when both zone ID and index are present is the part placed in its recorded
                ' zone; for example ZoneID "Left" with ZoneIndex "2" adds at index 2. A
                ' non-numeric index makes Integer.Parse throw, which the general Catch logs.
                If (Not (String.Equals(detail.ZoneID, String.Empty) OrElse String.Equals(detail.ZoneIndex, String.Empty))) Then
                    webid = wService.AddWebPartToZone(url, PartDetails, WebPartPagesManagement.Storage.Shared, detail.ZoneID, Integer.Parse(detail.ZoneIndex))
                    If (detail.IsWikiPage AndAlso Not String.IsNullOrEmpty(detail.WikiContent)) Then
                        ' The wiki markup refers to the part by its old StorageKey; swapping in
                        ' the Guid returned by the add makes the markup point at the newly created
                        ' part.
                        wikicontent = detail.WikiContent.Replace(detail.StorageKey, webid.ToString)
                    End If
                Else
                    If (detail.IsWikiPage) Then
                        ' Wiki pages without a recorded zone go into the "wpz" zone at index 0,
                        ' and the storage key is swapped the same way.
                        webid = wService.AddWebPartToZone(url, PartDetails, WebPartPagesManagement.Storage.Shared, "wpz", 0)
                        If (Not String.IsNullOrEmpty(detail.WikiContent)) Then
                            wikicontent = detail.WikiContent.Replace(detail.StorageKey, webid.ToString)
                        End If
                    Else
                        ' Non-wiki pages without a zone are added with no placement, and the
                        ' returned value is not used, so wikicontent keeps detail.WikiContent.
                        wService.AddWebPart(url, PartDetails, WebPartPagesManagement.Storage.Shared)
                    End If
                End If
            Catch ex As SoapException
                ' For SOAP faults the server's message is in Detail.InnerText, not in Message.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CreateFailedWebparts", ex.Detail.InnerText)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CreateFailedWebparts", ex.Message)
            End Try
        Else
            ' A false result or empty markup skips the add entirely; the markup is passed to the
            ' log as extra detail.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CreateFailedWebparts", "Retry Webparts Failed", PartDetails)
        End If
        wService.Dispose()
    End Function

#Region "#Public Methods"
    ''' <summary>
    ''' Drops the cached list collection so the next code that reads _SPListCollection finds
    ''' Nothing.
    ''' </summary>
    Public Sub ResetListCollection()
        _SPListCollection = Nothing
    End Sub

    ''' <summary>
    ''' Only the children of the first node are examined. An empty list throws; the error is
    ''' logged. A child without a "name" attribute is skipped. Children with empty text keep their
    ''' value.
    ''' </summary>
    Public Shared Sub SetAttributeValueV3webparts(ByVal nodes As XmlNodeList, ByVal AttributeName As String, ByVal Value As String)
        Try
            If Not nodes(0).ChildNodes Is Nothing Then
                For Each node As XmlNode In nodes(0).ChildNodes
                    If Not node.Attributes Is Nothing AndAlso Not node.Attributes("name") Is Nothing Then
                        ' Value.Equals is an ordinal comparison, so Option Compare Text does not
                        ' apply here: a child named "listname" does not match "ListName".
                        If node.Attributes("name").Value.Equals(AttributeName) AndAlso Not node.InnerText.Equals(String.Empty) Then
                            ' Every matching child is rewritten, not just the first one found.
                            node.InnerText = Value
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "SetAttributeValueV3webparts", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For each part on the source default.aspx it fetches the part XML, resolves any referenced
    ''' list to the same-titled list on targetWeb, rewrites the list properties, and adds the part
    ''' to this web's default.aspx in its original zone when known. Each part runs in its own Try,
    ''' so one failure never stops the loop; parts that cannot be added are collected in
    ''' FailedWebparts for CreateFailedWebparts.
    ''' </summary>
    Public Sub MigrateDefaultPageWebParts(ByVal sourceweb As SPWeb, ByVal targetWeb As SPWeb, ByVal sourceFileUrl As String, ByRef FailedWebparts As List(Of WebpartDetails))
        Try
            Dim sourcewebservices As WebPartPagesManagement.WebPartPagesWebService = Nothing
            Dim targetwebservices As WebPartPagesManagement.WebPartPagesWebService = Nothing
            Dim referencedlist As SPList = Nothing
            Dim referencedListnew As SPList = Nothing
            Dim webpartProperty As String = String.Empty
            Dim webpartname As String = String.Empty
            Dim status As Boolean = True
            Dim errorText As Object = String.Empty
            Dim webpartdetail As WebpartDetails
            Dim zonedetail As WebPartZoneDetails
            ' A fresh list is assigned, so anything the caller passed in is discarded rather than
            ' appended to.
            FailedWebparts = New List(Of WebpartDetails)
            ' Fetched lazily on the first part in the v3 or webpartpages namespace and then reused
            ' for every later part of the page.
            Dim zoneDetailsList As List(Of WebPartZoneDetails) = Nothing
            Try
                sourcewebservices = New Pelvera.SharePoint.Remoting.WebPartPagesManagement.WebPartPagesWebService
                sourcewebservices.Url = HttpRequestManager.GetManagementUrl(sourceweb.Url, HttpRequestManager.SPWebServiceManagementName.WebPart)
                sourcewebservices.Credentials = sourceweb.RequestManager.Credentials
                ' The source proxy uses the source web's own credentials and configuration.
                sourceweb.RequestManager.AssociateCredentialConfiguration(sourcewebservices, sourceweb.Url)

                targetwebservices = New Pelvera.SharePoint.Remoting.WebPartPagesManagement.WebPartPagesWebService
                targetwebservices.Url = HttpRequestManager.GetManagementUrl(targetWeb.Url, HttpRequestManager.SPWebServiceManagementName.WebPart)
                targetwebservices.Credentials = Me.RequestManager.Credentials
                ' The target proxy's endpoint comes from targetWeb.Url, but its credentials come
                ' from this web, and the parts are later added to Me.Url's default.aspx.
                Me.RequestManager.AssociateCredentialConfiguration(targetwebservices, targetWeb.Url)
                Dim webpartPropertiesXml As XmlNode
                ' The page list is always read from the source web's default.aspx, even though
                ' each part's XML is later fetched from sourceFileUrl.
                If sourceweb.Version.Family = SPVersionFamily.SharePoint2003 Then
                    webpartPropertiesXml = sourcewebservices.GetWebPartProperties(String.Concat(sourceweb.Url, "/default.aspx"), Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared)
                Else
                    webpartPropertiesXml = sourcewebservices.GetWebPartProperties2(String.Concat(sourceweb.Url, "/default.aspx"), Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared, Pelvera.SharePoint.Remoting.WebPartPagesManagement.SPWebServiceBehavior.Version3)
                End If
                ' For Each over an XmlNode walks its child nodes, so each iteration handles one
                ' web part entry.
                For Each webpartnode As XmlNode In webpartPropertiesXml
                    Try
                        ' A part without an ID attribute throws here; the general Catch below only
                        ' logs it, so such a part is not added to FailedWebparts.
                        Dim webpartId As String = webpartnode.Attributes("ID").Value
                        ' For parts in these two namespaces the name used in logs and failure
                        ' records is the zone ID found for the part; for others it is the text of
                        ' the Title child element.
                        If webpartnode.NamespaceURI.Equals("http://schemas.microsoft.com/WebPart/v3", StringComparison.InvariantCultureIgnoreCase) Or webpartnode.NamespaceURI.Equals("http://microsoft.com/sharepoint/webpartpages", StringComparison.InvariantCultureIgnoreCase) Then
                            If zoneDetailsList Is Nothing Then
                                zoneDetailsList = GetWebPartZoneDetails(sourceweb, sourceFileUrl)
                            End If
                            If zoneDetailsList IsNot Nothing Then
                                ' Matching is by substring: a zone detail is chosen when its
                                ' WebPartID text contains webpartId, and the first such zone's ID
                                ' is taken.
                                Dim zoneIds As IEnumerable(Of String) = zoneDetailsList.Where(Function(s) s.WebPartID.ToString().Contains(webpartId)).[Select](Function(s) s.ZoneID)
                                If Not zoneIds Is Nothing AndAlso zoneIds.Count > 0 Then
                                    webpartname = zoneIds.First()
                                End If
                            End If
                        Else
                            If Not IsNothing(webpartnode("Title")) Then
                                webpartname = webpartnode("Title").InnerText
                            End If
                        End If
                        'Get the Webpart Property through the Web Part Page Webservice
                        If sourceweb.RequestManager.VersionFamily > SPVersionFamily.SharePoint2003 Then
                            webpartProperty = sourcewebservices.GetWebPart2(sourceFileUrl, New Guid(webpartId), Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared, Pelvera.SharePoint.Remoting.WebPartPagesManagement.SPWebServiceBehavior.Version3)
                        Else
                            webpartProperty = sourcewebservices.GetWebPart(sourceFileUrl, New Guid(webpartId), Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared)
                        End If
                        Dim webpartxmldoc = New XmlDocument
                        ' Malformed part XML throws XmlException here, which lands in the per-part
                        ' general Catch and is only logged.
                        webpartxmldoc.LoadXml(webpartProperty)
                        ' Older-format parts carry a top-level ListName element holding the source
                        ' list's Guid; the target list is then found by that list's Title, not by
                        ' ID. Non-Guid text makes New Guid throw FormatException.
                        If webpartxmldoc.DocumentElement("ListName") IsNot Nothing AndAlso webpartxmldoc.DocumentElement("ListName").InnerText IsNot Nothing Then
                            referencedlist = sourceweb.Lists(New Guid(webpartxmldoc.DocumentElement("ListName").InnerText))
                            If referencedlist IsNot Nothing Then
                                referencedListnew = targetWeb.Lists(referencedlist.Title)
                            End If
                        End If
                        ' Newer-format parts keep list references as named property children of
                        ' the first "properties" element.
                        Dim listreference As XmlNodeList = webpartxmldoc.GetElementsByTagName("properties")
                        If (Not listreference Is Nothing) And listreference.Count > 0 Then
                            For Each propertynode As XmlNode In listreference(0).ChildNodes
                                If Not propertynode.Attributes("name") Is Nothing Then
                                    Dim reflibnode As XmlNode = propertynode
                                    ' ListName, ListId and LibraryGuid are each looked up; every
                                    ' match repeats the lookup, so the last property that resolves
                                    ' a source list decides the target pair.
                                    If (propertynode.Attributes("name").Value.Equals("ListName") Or propertynode.Attributes("name").Value.Equals("ListId") Or propertynode.Attributes("name").Value.Equals("LibraryGuid")) And Not reflibnode.InnerText Is String.Empty Then
                                        Dim listGuid As Guid
                                        ' The value may be a Guid such as "{1A2B…}" or a list
                                        ' name; TryParse picks a lookup by ID or by title.
                                        If Guid.TryParse(reflibnode.InnerText, listGuid) Then
                                            referencedlist = sourceweb.Lists(New Guid(propertynode.InnerText))
                                        Else
                                            referencedlist = sourceweb.Lists(reflibnode.InnerText)
                                        End If
                                        If referencedlist IsNot Nothing Then
                                            referencedListnew = targetWeb.Lists(referencedlist.Title)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        ' When a target list was found, its identity is written into the part so
                        ' the copied part shows the target list rather than the source one.
                        If referencedListnew IsNot Nothing Then
                            If Not (listreference Is Nothing) AndAlso listreference.Count > 0 Then
                                ' ListName gets the bare upper-case Guid and ListId the braced
                                ' form, e.g. ID 1a2b… gives "1A2B…" and "{1A2B…}".
                                ' SetAttributeValueV3webparts only overwrites properties that
                                ' already held a value.
                                SetAttributeValueV3webparts(listreference, "ListName", referencedListnew.ID.ToString.ToUpper)
                                SetAttributeValueV3webparts(listreference, "ListId", "{" & referencedListnew.ID.ToString.ToUpper & "}")
                                ' TitleUrl, ViewGuid and WebId are repointed to the target list's
                                ' URL, its default view and its parent web.
                                SetAttributeValueV3webparts(listreference, "TitleUrl", referencedListnew.OriginalServerRelativeUrl)
                                SetAttributeValueV3webparts(listreference, "ViewGuid", referencedListnew.Views.DefaultView.ID.ToString.ToUpper)
                                SetAttributeValueV3webparts(listreference, "WebId", referencedListnew.ParentWeb.ID.ToString.ToUpper)
                            Else
                                ' Older-format path: if ListName equals this web's ID in braces
                                ' (compared case-insensitively), status becomes False and the part
                                ' is recorded as failed instead of being added.
                                Dim [lib] As String = "{" & Me.ID.ToString & "}"
                                If String.Equals([lib], webpartxmldoc.DocumentElement("ListName").InnerText, StringComparison.InvariantCultureIgnoreCase) Then
                                    status = False
                                End If
                                ' The Guid is written in the default lower-case form inside
                                ' braces, unlike the upper-case values used for newer-format
                                ' parts.
                                webpartxmldoc.DocumentElement("ListName").InnerText = "{" & referencedListnew.ID.ToString & "}"
                            End If
                        Else
                            ' A source list with no same-titled list on the target also marks the
                            ' part as failed, so it is retried later rather than added pointing at
                            ' the source list.
                            If Not referencedlist Is Nothing AndAlso referencedListnew Is Nothing Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPlist", "CreateWebPart", "Unable to get the Referenced List" & "[" & referencedlist.Title & "]" & " from the Destination Web")
                                status = False
                            End If
                        End If
                        ' This inner Try separates failures of the add call from failures of
                        ' fetching and rewriting the part.
                        Try
                            If status = True Then
                                If (Not zoneDetailsList Is Nothing) Then
                                    Dim zoneassign As Boolean = False
                                    For Each zonedetail In zoneDetailsList
                                        ' The = operator here compares case-insensitively under
                                        ' Option Compare Text; the first matching zone detail
                                        ' supplies zone ID and index, and the loop stops there.
                                        If webpartId = zonedetail.WebPartID.ToString Then
                                            targetwebservices.AddWebPartToZone(Me.Url & "/default.aspx", webpartxmldoc.OuterXml, Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared, zonedetail.ZoneID, zonedetail.ZoneIndex)
                                            zoneassign = True
                                            Exit For
                                        End If
                                    Next
                                    ' When no zone detail matches, the part is added with no zone
                                    ' placement.
                                    If zoneassign = False Then
                                        targetwebservices.AddWebPart(Me.Url & "/default.aspx", webpartxmldoc.OuterXml, Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared)
                                    End If
                                Else
                                    targetwebservices.AddWebPart(Me.Url & "/default.aspx", webpartxmldoc.OuterXml, Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared)
                                End If
                            Else
                                ' The failed record keeps the zone and the rewritten XML, which is
                                ' what CreateFailedWebparts needs for the retry. Title here is
                                ' the part's name. status is set back to True so the next part
                                ' starts clean.
                                webpartdetail = New WebpartDetails
                                webpartdetail.Title = webpartname
                                ' String.Equals here is ordinal, so case matters, and the loop
                                ' does not stop early: the last matching zone detail supplies the
                                ' values.
                                If (Not zoneDetailsList Is Nothing) Then
                                    For Each zonedetail In zoneDetailsList
                                        If String.Equals(zonedetail.WebPartID.ToString(), webpartId) Then
                                            webpartdetail.ZoneID = zonedetail.ZoneID
                                            webpartdetail.ZoneIndex = zonedetail.ZoneIndex.ToString
                                        End If
                                    Next
                                End If
                                webpartdetail.Xml = webpartxmldoc.OuterXml()
                                FailedWebparts.Add(webpartdetail)
                                ' errorText accumulates one line per failed part over the whole
                                ' page.
                                errorText = errorText + "[" + webpartname + "] Webpart could not be created" & vbNewLine
                                status = True
                            End If
                        Catch ex As SoapException
                            errorText = errorText + ex.Detail.InnerText + vbNewLine
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPweb", "CreateWebPart-e4", ex.Detail.InnerText + webpartname + webpartxmldoc.OuterXml)
                            webpartdetail = New WebpartDetails
                            webpartdetail.Title = webpartname
                            If (Not zoneDetailsList Is Nothing) Then
                                For Each zonedetail In zoneDetailsList
                                    If String.Equals(zonedetail.WebPartID.ToString(), webpartId) Then
                                        webpartdetail.ZoneID = zonedetail.ZoneID
                                        webpartdetail.ZoneIndex = zonedetail.ZoneIndex.ToString
                                    End If
                                Next
                            End If
                            webpartdetail.Xml = webpartxmldoc.OuterXml()
                            FailedWebparts.Add(webpartdetail)
                            errorText = errorText + "[" + webpartname + "] Webpart could not be created" & vbNewLine
                            status = True
                        End Try
                    Catch ex As SoapException
                        errorText = errorText + ex.Detail.InnerText + vbNewLine
                        Dim webpartdetail1 = New WebpartDetails
                        webpartdetail1.Title = webpartname
                        If (Not zoneDetailsList Is Nothing) Then
                            For Each zonedetail In zoneDetailsList
                                If Object.Equals(zonedetail.WebPartID.ToString(), webpartnode.Attributes("ID").Value) Then
                                    webpartdetail1.ZoneID = zonedetail.ZoneID
                                    webpartdetail1.ZoneIndex = zonedetail.ZoneIndex.ToString
                                End If
                            Next
                        End If
                        FailedWebparts.Add(webpartdetail1)
                    Catch ex As Exception
                        errorText = errorText + ex.Message + vbNewLine
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "MigrateDefaultPageWebParts-2", ex.Message + webpartname)
                    Finally
                        ' Clearing both lists here is what keeps a part with no list reference
                        ' from being repointed to the previous part's target list.
                        referencedlist = Nothing
                        referencedListnew = Nothing
                    End Try
                Next
            Catch ex As SoapException
                errorText = errorText + ex.Detail.InnerText
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "MigrateDefaultPageWebParts-2", ex.Detail.InnerText + webpartname + Me.Url & "/default.aspx")
            Catch ex As Exception
                errorText = errorText + ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "MigrateDefaultPageWebParts-3", ex.Message + Me.Url + "/default.aspx")
            Finally
                ' Both proxies are released whether the loop finished or failed; anything thrown
                ' here reaches the outermost Catch, which only logs it.
                sourcewebservices.Dispose()
                targetwebservices.Dispose()
                zoneDetailsList = Nothing
            End Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "MigrateDefaultPageWebParts-4", ex.Message + Me.Url + "/default.aspx")
        End Try
    End Sub

    Public Function GetWebParts(ByVal webPartPageUrl As String) As Microsoft.SharePoint.Client.WebParts.WebPartDefinitionCollection
        ' Delegates to the CSOM helper with the page URL and this web.
        Return Me.RequestManager.CSOM.GetWebParts(webPartPageUrl, Me)
    End Function

    Public Sub DeleteAllWebpartsinPage(ByVal pageUrl As String)
        ' Only 2007 webs use the SOAP service here; every other family, 2003 included, goes
        ' through CSOM.
        If Version.Family = SPVersionFamily.SharePoint2007 Then
            Dim ws As WebPartPagesManagement.WebPartPagesWebService = Nothing
            Try
                ws = New WebPartPagesManagement.WebPartPagesWebService
                ws.Credentials = RequestManager.Credentials
                ws.Url = HttpRequestManager.GetManagementUrl(Me.Url, HttpRequestManager.SPWebServiceManagementName.WebPart)
                RequestManager.AssociateCredentialConfiguration(ws, Me.Url)

                ' Reads the parts list from the page itself with Version3 behaviour, then deletes
                ' each part by its ID.
                Dim doc As XmlNode = ws.GetWebPartProperties2(pageUrl, WebPartPagesManagement.Storage.Shared, WebPartPagesManagement.SPWebServiceBehavior.Version3)
                For Each node As XmlNode In doc.ChildNodes
                    ' Each deletion has its own Try, so one part that cannot be deleted is logged
                    ' and the rest are still removed.
                    Try
                        Dim webpartId As String = node.Attributes("ID").Value
                        Dim webpartTitle As String = If(node.Attributes("Title") IsNot Nothing, node.Attributes("Title").InnerText, If(node("Title") IsNot Nothing, node("Title").InnerText, String.Empty))
                        ws.DeleteWebPart(pageUrl, New Guid(webpartId), WebPartPagesManagement.Storage.Shared)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "DeleteAllWebPartsInPage-SOAP -inner", ex.Message, pageUrl)
                    End Try
                Next

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "DeleteAllWebPartsInPage-SOAP", ex.Message, pageUrl)
            End Try
        Else

            Me.RequestManager.CSOM.DeleteAllWebPartsinPage(pageUrl, Me)
        End If

    End Sub

    Public Sub CloseAllWebPartsinPage(ByVal listRelativepageUrl As String)
        ' Depends on the order of SPVersionFamily values: 2010 and later use CSOM, while older
        ' webs only get a log entry and their parts stay open.
        If Version.Family >= SPVersionFamily.SharePoint2010 Then
            Me.RequestManager.CSOM.CloseAllWebPartsinPage(listRelativepageUrl, Me)
        Else
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CloseWebPartsInPage", "unable to close web parts in page as CSOM is not supported.")
        End If
    End Sub

#End Region

#Region "#Properties"
    Public ReadOnly Property ClientContext As ClientContext
        Get
            Return _ClientContext
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return _Title
        End Get
    End Property

    Public ReadOnly Property InternalName As String
        Get
            Return _InternalName
        End Get
    End Property

    Public ReadOnly Property Url As String
        Get
            Return _Url
        End Get
    End Property

    ''' <summary>The web's Url under the names the migrator engine (part 018) reads it.</summary>
    Public ReadOnly Property FullUrl As String
        Get
            Return _Url
        End Get
    End Property

    ''' <summary>
    ''' Same value as Url.
    ''' </summary>
    Public ReadOnly Property WebUrl As String
        Get
            Return _Url
        End Get
    End Property

    Public ReadOnly Property Path As String
        Get
            Return _Url
        End Get
    End Property

    Public ReadOnly Property AbsoluteURL As String
        Get
            Return _Url
        End Get
    End Property

    ''' <summary>The path part of the web's Url ("/sites/a"; "/" for a host root), as the migrator engine (part 018) reads it.</summary>
    Public ReadOnly Property ServerRelativeUrl As String
        Get
            Dim address As Uri = Nothing
            ' A relative or unparseable Url yields an empty string, never Nothing.
            If Not Uri.TryCreate(_Url, UriKind.Absolute, address) Then
                Return String.Empty
            End If
            ' AbsolutePath drops the host, query and fragment and keeps percent-encoding.
            Dim path As String = address.AbsolutePath
            If path.Length > 1 Then
                path = path.TrimEnd("/"c)
            End If
            Return path
        End Get
    End Property

    Public ReadOnly Property RelativeUrl As String
        Get
            ' Same value as ServerRelativeUrl.
            Return ServerRelativeUrl
        End Get
    End Property

    ''' <summary>The family of the web's server version under the name the migrator engine (part 018) reads it.</summary>
    Public ReadOnly Property SPVersion As SPVersionFamily
        Get
            ' Goes through Version, so the family is derived again from the request manager on
            ' every read.
            Return Version.Family
        End Get
    End Property

    ''' <summary>The web's Title under the name the migrator engine (part 018) reads it.</summary>
    Public ReadOnly Property DisplayName As String
        Get
            Return _Title
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _Description
        End Get
    End Property

    Public ReadOnly Property WelcomePage As String
        Get
            Return _WelcomePage
        End Get
    End Property

    Public ReadOnly Property WelcomePageLibrary As String
        Get
            Return _WelcomePageLibrary
        End Get
    End Property

    Public ReadOnly Property IsTreeViewEnabled As Boolean
        Get
            Return _IsTreeViewEnabled
        End Get
    End Property

    Public ReadOnly Property IsQuickLaunchEnabled As Boolean
        Get
            Return _IsQuickLaunchEnabled
        End Get
    End Property

    Public ReadOnly Property QuickLaunchNodes As List(Of NavigationNodes)
        Get
            Return _QuickLaunchNodes
        End Get
    End Property

    Public ReadOnly Property TopNavigationNodes As List(Of NavigationNodes)
        Get
            Return _TopNavigationNodes
        End Get
    End Property

    Public ReadOnly Property UseSharedNavigation As Boolean
        Get
            Return _UseSharedNavigation
        End Get
    End Property

    Public ReadOnly Property Language As Integer
        Get
            Return _Language
        End Get
    End Property

    Public ReadOnly Property Version As SPVersion
        Get
            ' Maps the request manager's family to a fixed major version: 2003 → 6, 2007 → 12,
            ' 2010 → 14, 2013 → 15, with zero minor, build and revision. For any other family the
            ' previously stored _Version is returned unchanged.
            If RequestManager.VersionFamily = SPVersionFamily.SharePoint2003 Then
                _Version = New SPVersion(6, 0, 0, 0)
            ElseIf RequestManager.VersionFamily = SPVersionFamily.SharePoint2007 Then
                _Version = New SPVersion(12, 0, 0, 0)
            ElseIf RequestManager.VersionFamily = SPVersionFamily.SharePoint2010 Then
                _Version = New SPVersion(14, 0, 0, 0)
            ElseIf RequestManager.VersionFamily = SPVersionFamily.SharePoint2013 Then
                _Version = New SPVersion(15, 0, 0, 0)
            End If
            Return _Version
        End Get
    End Property

    Public ReadOnly Property ID As Guid
        Get
            ' If LoadWebMetadata leaves _ID empty, every later read calls it again.
            If _ID.Equals(Guid.Empty) Then LoadWebMetadata()
            Return _ID
        End Get
    End Property

    Public ReadOnly Property HasUniqueSecurity As Boolean
        Get
            If _ID.Equals(Guid.Empty) Then LoadWebMetadata()
            ' Triggers the same lazy load as ID and returns the inverse of the stored
            ' _HasUnqiqueSecurity flag.
            Return Not _HasUnqiqueSecurity
        End Get
    End Property

    Public ReadOnly Property IsPortalSubsite As Boolean
        Get
            Return _IsPortalSubsite
        End Get
    End Property

    Public ReadOnly Property PermissionXMlDocument As XmlDocument
        Get
            Return _PermissionsXml
        End Get
    End Property

    Public ReadOnly Property LCID As Integer
        Get
            ' LCID, WebTemplate and SortOrder share the ID-based lazy load, so reading any one of
            ' them first fills the others too.
            If _ID.Equals(Guid.Empty) Then LoadWebMetadata()
            Return _LCID
        End Get
    End Property

    Public ReadOnly Property WebTemplate As String
        Get
            If _ID.Equals(Guid.Empty) Then LoadWebMetadata()
            Return _WebTemplate
        End Get
    End Property

    Public ReadOnly Property SortOrder As UInt32
        Get
            If _ID.Equals(Guid.Empty) Then LoadWebMetadata()
            Return _SortOrder
        End Get
    End Property

    Public ReadOnly Property TimeZone As UShort
        Get
            If _ID.Equals(Guid.Empty) Then LoadWebMetadata()
            ' CUShort throws OverflowException when the stored value is negative or above 65535.
            Return CUShort(_TimeZone)
        End Get
    End Property
#End Region

End Class

End Namespace
