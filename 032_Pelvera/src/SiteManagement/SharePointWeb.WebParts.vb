' Copies the web parts on one page of a source web onto a page of this web, then pushes each
' copied part's list view definition into the destination list. A home-page target is checked out
' first. Two web part service proxies are built, one per web. Each source part's XML is fetched
' and its list, web, folder and link references are rewritten to their destination equivalents.
' The part is then added to the target page, or kept in WebpartCollection to be added later, and a
' dictionary keyed by the new part id carries its view XML and source list into a second pass over
' the target page.
Imports System.Globalization
Imports System.Web.Services.Protocols
Imports System.Xml
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.WebPartPagesManagement
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement
    Partial Public Class SharePointWeb
        Implements IDisposable, IRemoteObject, ICopyable(Of SharePointWeb, XWebCreate, XWebUpdate)

        ''' <summary>
        ''' Imports the WebParts
        ''' </summary>
        ''' <param name="oSourceWeb">Specifies the source web request object</param>
        ''' <param name="strSourcePageServerRelativeURL">Specifies the ServerRelativeURL of the source page</param>
        ''' <param name="strTargetPageServerRelativeURL">Specifies the ServerRelativeURL of the destination page</param>
        ''' <param name="intMode">Specifies the import type</param>
        ''' <param name="WebpartCollection">Receives the webparts that are to be added again</param>
        ''' <param name="sourceValues">Receives the messages of the import preparation</param>
        ''' <returns>Result log</returns>
        Public Function SyncWebPartPage(ByVal oSourceWeb As SharePointWeb, ByVal strSourcePageServerRelativeURL As String, ByVal strTargetPageServerRelativeURL As String, ByVal intMode As Integer, ByRef WebpartCollection As List(Of WebPartDescriptor), ByRef sourceValues As List(Of String)) As List(Of String)
            ' Holds zone name and ordinal data for the source page's parts. It is loaded on first
            ' need and used both to place added parts and to fill the descriptors of collected
            ' parts. It is cleared in the outer Finally.
            Dim addWebpartCollection As List(Of WebPartInfo) = Nothing
            ' Anything that escapes the inner handlers, including from the second pass, lands in
            ' the outer Catch, and the method then returns Nothing instead of the log list.
            Try
                ' These stay Nothing if service creation fails. The Finally at 510 calls Dispose
                ' only on those that were created.
                Dim sourceWebMgmtSvc As WebPartPagesWebService = Nothing
                Dim destWebMgmtSvc As WebPartPagesWebService = Nothing
                Dim strListViewXml As String = String.Empty
                ' Links the two passes. The key is the string form of the Guid returned by the add
                ' call, and the value is the part's view XML and source list. A part found on the
                ' target page in the second pass whose id is not a key throws KeyNotFoundException
                ' there, which is logged and skips that part.
                Dim dictDestPageWebpartGuids As New Dictionary(Of String, WebPartContext)
                ' oSourceList and oDestList are set by several lookups within one part and read by
                ' later steps of that part. The per-part Finally clears them so they never carry
                ' into the next part.
                Dim oSourceList As ListDefinition = Nothing
                Dim oDestList As ListDefinition = Nothing
                Dim strWebPartXml As String = String.Empty
                ' Becomes the return value. It gets one message per collected, missing-list or
                ' failed part, plus a page-level message if the first pass aborts.
                Dim arrlstSuccessErrorLogs As New List(Of String)
                ' The caller's list is replaced rather than appended to. It ends up holding at
                ' most the single mode 0 or mode 1 preparation message.
                sourceValues = New List(Of String)
                Dim strWebpartTitle As String = String.Empty
                ' True sends the part to the add calls. False sends it to the collection path,
                ' which puts it in WebpartCollection instead. It is set False when the destination
                ' list id equals the web id or the destination list is missing, and set back to
                ' True at the end of the collection path, so it normally affects only the current
                ' part.
                Dim blnProcessImport As Boolean = True
                ' Set True just before an add call, so the per-part Finally records a dictionary
                ' entry for this part. If the add call throws, strAddedWpId still holds the
                ' previous part's id (Guid.Empty for the first part), and the ContainsKey check
                ' decides whether anything is recorded.
                Dim blnWebpartAdded As Boolean = False
                WebpartCollection = New List(Of WebPartDescriptor)
                ' True when the target URL ends with HomePageSuffix. This selects zone-based adds,
                ' the page content update through the client object model, and the check-in in the
                ' outer Finally.
                Dim blnIsHomePage As Boolean = False
                Dim objPageFile As ResourceLinkRewriter = Nothing
                Dim objWebPartInfo As WebPartInfo = Nothing
                ' Id of the most recently added part. It is not reset per part; it is reused as
                ' the dictionary key in the per-part Finally.
                Dim strAddedWpId As Guid = Guid.Empty

                ' Check-out runs in its own Try, so a failure here is only logged and the import
                ' continues against the page as it is.
                Try
                    If strTargetPageServerRelativeURL.EndsWith(ResourceStrings.HomePageSuffix, StringComparison.InvariantCultureIgnoreCase) Then
                        blnIsHomePage = True
                        ' Trailing slashes are trimmed from SiteUrl before SitePagesPath is
                        ' appended, so a SiteUrl ending in "/" does not yield a doubled slash.
                        Dim oPagesList As ListDefinition = FindListDefinition(String.Concat(SiteUrl.Trim().TrimEnd("/"c), ResourceStrings.SitePagesPath))
                        objPageFile = ReadFileDetails(ResourceStrings.HomePageSuffix, oPagesList)
                        If objPageFile IsNot Nothing Then
                            ' IsCheckedOut is read only after ResetStatus. The same pair is
                            ' repeated in the outer Finally before deciding to check in.
                            objPageFile.ResetStatus()
                            ' A page that is already checked out is left as it is with no log
                            ' line. The outer Finally still checks it in if it is still checked
                            ' out at that point.
                            If Not objPageFile.IsCheckedOut Then
                                If objPageFile.CheckOut() Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.CheckOutLogSubject, ResourceStrings.CheckOutSucceeded)
                                Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.CheckOutLogSubject, ResourceStrings.CheckOutFailed)
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.CheckOutErrorSubject, ex.Message)
                End Try

                ' A SoapException or other exception that is not caught per part or per property
                ' ends the whole first pass. The remaining source parts are then not processed,
                ' but the second pass and the return still run.
                Try
                    ' The source proxy uses the source web's service URL, credentials and SOAP
                    ' authentication. The destination proxy below uses this web's. Both are
                    ' disposed in the outer Finally.
                    sourceWebMgmtSvc = New WebPartPagesWebService
                    sourceWebMgmtSvc.Url = SharePointConnection.BuildServiceUrl(oSourceWeb.SiteUrl, SharePointConnection.ManagementType.WebPart)
                    sourceWebMgmtSvc.Credentials = oSourceWeb.Connection.Credentials
                    oSourceWeb.Connection.ApplySoapAuthentication(sourceWebMgmtSvc, oSourceWeb.SiteUrl)

                    destWebMgmtSvc = New WebPartPagesWebService
                    destWebMgmtSvc.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.WebPart)
                    destWebMgmtSvc.Credentials = Connection.Credentials
                    Connection.ApplySoapAuthentication(destWebMgmtSvc, SiteUrl)

                    Dim SourceWebPartCollectionNode As XmlNode

                    ' Only a 2003-family source uses the older GetWebPartProperties. Every later
                    ' family uses GetWebPartProperties2 with Version3 behaviour. The per-part XML
                    ' fetch below chooses instead by Connection.SharePointVersion.
                    If oSourceWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                        SourceWebPartCollectionNode = sourceWebMgmtSvc.GetWebPartProperties(strSourcePageServerRelativeURL, Storage.Shared)
                    Else
                        SourceWebPartCollectionNode = sourceWebMgmtSvc.GetWebPartProperties2(strSourcePageServerRelativeURL, Storage.Shared, SPWebServiceBehavior.Version3)
                    End If

                    ' Mode 1 calls DeleteWebParts and mode 0 calls GetPermissionLevel, each with
                    ' HomePageSuffix for a home page and PageLabel otherwise. Any other mode skips
                    ' this step. A null or empty result gives a fixed message; otherwise the
                    ' prefix is joined with the returned text.
                    If intMode = 1 Then
                        Dim targetPath As String = String.Empty
                        If blnIsHomePage Then
                            targetPath = DeleteWebParts(ResourceStrings.HomePageSuffix)
                        Else
                            targetPath = DeleteWebParts(ResourceStrings.PageLabel)
                        End If
                        If String.IsNullOrEmpty(targetPath) Then
                            sourceValues.Add(ResourceStrings.NoWebPartsRemoved)
                        Else
                            sourceValues.Add(String.Concat(ResourceStrings.WebPartsRemovedPrefix, targetPath))
                        End If
                    ElseIf intMode = 0 Then
                        Dim targetPath As String = String.Empty
                        If blnIsHomePage Then
                            targetPath = GetPermissionLevel(ResourceStrings.HomePageSuffix)
                        Else
                            targetPath = GetPermissionLevel(ResourceStrings.PageLabel)
                        End If
                        If String.IsNullOrEmpty(targetPath) Then
                            sourceValues.Add(ResourceStrings.NoPermissionLevel)
                        Else
                            sourceValues.Add(String.Concat(ResourceStrings.PermissionLevelPrefix, targetPath))
                        End If
                    End If

                    ' Each child node of the returned properties node is one web part on the
                    ' source page. Per-part state is reset at the top of each iteration.
                    For Each nSourceWebPartNode As XmlNode In SourceWebPartCollectionNode
                        Dim strWebPartId As String
                        objWebPartInfo = Nothing
                        strWebpartTitle = String.Empty
                        strListViewXml = String.Empty
                        blnWebpartAdded = False
                        ' The id comes from the ID attribute with IdDecoration replaced. It must
                        ' parse as a Guid for the XML fetch, and it is compared as text with
                        ' WebPartInfo.Id.ToString(), which is lowercase with hyphens. That
                        ' ordinal, case-sensitive comparison only matches if the replacement
                        ' produces exactly that form.
                        strWebPartId = nSourceWebPartNode.Attributes(ResourceStrings.IdAttribute).Value.Replace(ResourceStrings.IdDecoration, ResourceStrings.IdDecorationReplacement)

                        ' Zone data is looked up only for parts whose node is in the V2 or V3 web
                        ' part namespace. Other parts keep objWebPartInfo as Nothing and are added
                        ' without a zone.
                        If nSourceWebPartNode.NamespaceURI.Equals(ResourceStrings.WebPartV2Namespace, StringComparison.InvariantCultureIgnoreCase) Or nSourceWebPartNode.NamespaceURI.Equals(ResourceStrings.WebPartV3Namespace, StringComparison.InvariantCultureIgnoreCase) Then
                            ' GetPageWebParts is called once per call when it returns a list. If
                            ' it returns Nothing, it is called again for the next
                            ' namespace-matching part.
                            If addWebpartCollection Is Nothing Then
                                addWebpartCollection = GetPageWebParts(oSourceWeb, strSourcePageServerRelativeURL)
                            End If
                            If addWebpartCollection IsNot Nothing AndAlso addWebpartCollection.Count > 0 Then
                                ' Filters by id, then projects each match through
                                ' AsViewDescriptor. Count() and First() each enumerate the query,
                                ' and only the first match is used.
                                Dim matchingWebParts As IEnumerable(Of WebPartInfo) = addWebpartCollection.Where(Function(part) String.Equals(part.Id.ToString(), strWebPartId)).Select(AddressOf AsViewDescriptor)
                                If matchingWebParts IsNot Nothing AndAlso matchingWebParts.Count() > 0 Then
                                    objWebPartInfo = matchingWebParts.First()
                                End If
                            End If
                        End If

                        ' The title is used only in messages and logs, so an untitled part is
                        ' reported with an empty title.
                        If Not IsNothing(nSourceWebPartNode(ResourceStrings.TitleElement)) Then
                            strWebpartTitle = nSourceWebPartNode(ResourceStrings.TitleElement).InnerText
                        End If

                        If oSourceWeb.Connection.SharePointVersion > SPVersionFamily.SharePoint2003 Then
                            strWebPartXml = sourceWebMgmtSvc.GetWebPart2(strSourcePageServerRelativeURL, New Guid(strWebPartId), Storage.Shared, SPWebServiceBehavior.Version3)
                        Else
                            strWebPartXml = sourceWebMgmtSvc.GetWebPart(strSourcePageServerRelativeURL, New Guid(strWebPartId), Storage.Shared)
                        End If

                        ' Source Webpart Properites
                        Dim oDestPageAspxWPProperties As New XmlDocument
                        ' Parsing is outside the per-part Try, so malformed part XML reaches the
                        ' page-level Catch and ends the first pass.
                        oDestPageAspxWPProperties.LoadXml(strWebPartXml)

                        ' The ListName element is preferred over ListId. The text is looked up as
                        ' a list id in the source web, and the destination list is the list in
                        ' this web with the same title. No title match leaves oDestList Nothing,
                        ' which the missing-list branch handles later.
                        If oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ListNameElement) IsNot Nothing AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ListNameElement).InnerText IsNot Nothing Then
                            oSourceList = oSourceWeb.GetSiteCollectionById(oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ListNameElement).InnerText)
                            If oSourceList IsNot Nothing Then
                                oDestList = GetSiteCollectionByName(oSourceList.ListTitle)
                            End If
                        ElseIf oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ListIdElement) IsNot Nothing AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ListIdElement).InnerText IsNot Nothing Then
                            oSourceList = oSourceWeb.GetSiteCollectionById(oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ListIdElement).InnerText)
                            If oSourceList IsNot Nothing Then
                                oDestList = GetSiteCollectionByName(oSourceList.ListTitle)
                            End If
                        End If
                        ' strListViewXml is declared outside the loop and is reset per part.
                        ' If a part has no ViewXml and no ListViewXml property, the value stored
                        ' for it in the Finally is empty.
                        If oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ViewXmlElement) IsNot Nothing AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ViewXmlElement).InnerText IsNot Nothing Then
                            ' The ViewXml element's text is itself an XML document. It is parsed
                            ' and only its root element's OuterXml is kept, so a malformed value
                            ' throws to the page-level Catch.
                            Dim doc As New XmlDocument
                            doc.LoadXml(oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ViewXmlElement).InnerText)
                            strListViewXml = doc.DocumentElement.OuterXml.ToString
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.PropertyLogSubject, ResourceStrings.ViewXmlElement, strListViewXml)
                        End If

                        ' The metadata check sets at most one of the web, list and folder flags.
                        ' The part-type check sets at most one of the content, source and frame
                        ' flags. A part can therefore have up to two flags set.
                        Dim blnFrameLink As Boolean = False
                        Dim blnWebLink As Boolean = False
                        Dim blnListLink As Boolean = False
                        Dim blnFolderLink As Boolean = False
                        Dim blnContentLink As Boolean = False
                        Dim blnSourceLink As Boolean = False
                        Dim listTypeNodes As XmlNodeList = oDestPageAspxWPProperties.GetElementsByTagName(ResourceStrings.MetaDataElement)
                        Dim stringVal As String = String.Empty
                        ' Only the first MetaData element's name attribute is examined. The ElseIf
                        ' order means the first marker found wins, and both web link markers set
                        ' blnWebLink.
                        If listTypeNodes IsNot Nothing AndAlso listTypeNodes.Count > 0 AndAlso listTypeNodes(0).Attributes(ResourceStrings.NameAttribute) IsNot Nothing Then
                            stringVal = listTypeNodes(0).Attributes(ResourceStrings.NameAttribute).Value
                            If stringVal.Contains(ResourceStrings.WebLinkMarker) Then
                                blnWebLink = True
                            ElseIf stringVal.Contains(ResourceStrings.WebLinkAltMarker) Then
                                blnWebLink = True
                            ElseIf stringVal.Contains(ResourceStrings.ListLinkMarker) Then
                                blnListLink = True
                            ElseIf stringVal.Contains(ResourceStrings.FolderLinkMarker) Then
                                blnFolderLink = True
                            End If
                        End If

                        ' Markers are tested in order content, source, frame against the PartType
                        ' text, so text containing several markers counts as the first one.
                        If oDestPageAspxWPProperties.DocumentElement(ResourceStrings.PartTypeElement) IsNot Nothing AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.PartTypeElement).InnerText IsNot Nothing Then
                            stringVal = oDestPageAspxWPProperties.DocumentElement(ResourceStrings.PartTypeElement).InnerText
                            If stringVal.Contains(ResourceStrings.ContentLinkMarker) Then
                                blnContentLink = True
                            ElseIf stringVal.Contains(ResourceStrings.SourceLinkMarker) Then
                                blnSourceLink = True
                            ElseIf stringVal.Contains(ResourceStrings.FrameLinkMarker) Then
                                blnFrameLink = True
                            End If
                        End If

                        ' Only the children of the first Properties element are scanned.
                        ' Properties without a name attribute are ignored.
                        Dim xmlNodes As XmlNodeList = oDestPageAspxWPProperties.GetElementsByTagName(ResourceStrings.PropertiesElement)
                        If xmlNodes IsNot Nothing And xmlNodes.Count > 0 Then
                            For Each xnode As XmlNode In xmlNodes(0).ChildNodes
                                Dim strURL As String = String.Empty
                                ' Each property has its own Try. A failure logs the property's XML
                                ' and moves on to the next property, leaving that property
                                ' unchanged.
                                Try
                                    If xnode.Attributes(ResourceStrings.NameAttribute) IsNot Nothing Then
                                        Dim oPropertyNode As XmlNode

                                        oPropertyNode = xnode
                                        ' A ListViewXml property replaces any value taken from the
                                        ' ViewXml element, so the property wins when both exist.
                                        If xnode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.ListViewXmlProperty, StringComparison.InvariantCultureIgnoreCase) Then
                                            strListViewXml = oPropertyNode.InnerText
                                        End If
                                        ' For a ListName, ListGuid or ListId property, text that
                                        ' parses as a Guid is looked up by id and any other text
                                        ' by name in the source web. A found list replaces the one
                                        ' chosen from the document element, and its same-titled
                                        ' list in this web becomes oDestList.
                                        If (xnode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.ListNameElement) Or xnode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.ListGuidProperty) Or xnode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.ListIdElement)) And (oPropertyNode.InnerText IsNot String.Empty) Then
                                            Dim checkGuid As Guid
                                            If System.Guid.TryParse(oPropertyNode.InnerText, checkGuid) Then
                                                oSourceList = oSourceWeb.GetSiteCollectionById(xnode.InnerText)
                                            Else
                                                oSourceList = oSourceWeb.GetSiteCollectionByName(oPropertyNode.InnerText)
                                            End If
                                            If oSourceList IsNot Nothing Then
                                                oDestList = GetSiteCollectionByName(oSourceList.ListTitle)
                                            End If
                                        ElseIf blnWebLink AndAlso xnode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.WebUrlProperty) AndAlso Not String.IsNullOrEmpty(oPropertyNode.InnerText) Then
                                            strURL = oPropertyNode.InnerText
                                        ElseIf blnListLink AndAlso xnode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.ListUrlProperty) AndAlso Not String.IsNullOrEmpty(oPropertyNode.InnerText) Then
                                            strURL = oPropertyNode.InnerText
                                        ElseIf blnFolderLink AndAlso xnode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.FolderUrlProperty) AndAlso Not String.IsNullOrEmpty(oPropertyNode.InnerText) Then
                                            strURL = oPropertyNode.InnerText
                                        End If
                                        If Not String.IsNullOrEmpty(strURL) Then
                                            Dim siteUri As New Uri(SharePointConnection.SafeUnescapeUrl(oSourceWeb.SiteUrl))
                                            Dim siteAbsoluteUrl As String = siteUri.GetLeftPart(UriPartial.Authority)
                                            If strURL.StartsWith(ResourceStrings.SlashText) Then
                                                strURL = String.Concat(siteAbsoluteUrl, strURL)
                                            End If
                                            If blnWebLink Then
                                                Dim urlObject As SharePointWeb
                                                ' The 2007 family and earlier resolve the web
                                                ' through LegacyCollector, and later families
                                                ' through ModernCollector. The same split is applied
                                                ' to this web's version further down.
                                                If oSourceWeb.Version.Family <= SPVersionFamily.SharePoint2007 Then
                                                    urlObject = oSourceWeb.Connection.LegacyCollector.GetWebByUrl(strURL, Nothing, False)
                                                Else
                                                    urlObject = oSourceWeb.Connection.ModernCollector.GetWebByUrl(strURL, Nothing)
                                                End If
                                                If urlObject IsNot Nothing Then
                                                    ' A link to the source web itself is pointed at this
                                                    ' web's SiteUrl. A link to any other web is mapped
                                                    ' by replacing the source ResolvedUrl with this
                                                    ' web's ResolvedUrl, and is rewritten only if a web
                                                    ' exists at the mapped URL.
                                                    If String.Equals(urlObject.SiteUrl, oSourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                                        oPropertyNode.InnerText = SiteUrl
                                                    Else
                                                        Dim destinationWP As String = strURL.Replace(oSourceWeb.ResolvedUrl, ResolvedUrl)
                                                        Dim urlObject1 As SharePointWeb
                                                        If Version.Family <= SPVersionFamily.SharePoint2007 Then
                                                            urlObject1 = Connection.LegacyCollector.GetWebByUrl(destinationWP, Nothing, False)
                                                        Else
                                                            urlObject1 = Connection.ModernCollector.GetWebByUrl(destinationWP, Nothing)
                                                        End If
                                                        If urlObject1 IsNot Nothing Then
                                                            oPropertyNode.InnerText = urlObject1.SiteUrl
                                                        End If
                                                    End If
                                                End If
                                            ElseIf blnListLink OrElse blnFolderLink Then
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.PropertyLogSubject, ResourceStrings.ListLinkLogMessage)
                                                ' The web holding the URL is fetched and its list
                                                ' found by URL. A URL not inside a list leaves the
                                                ' property unchanged. A failed fetch surfaces as an
                                                ' exception caught by the per-property handler.
                                                Dim oLinkWeb As SharePointWeb = oSourceWeb.Connection.FetchSiteData(strURL, "", Nothing)
                                                Dim oLinkList As ListDefinition = oLinkWeb.FindListDefinition(strURL)
                                                If oLinkList IsNot Nothing Then
                                                    Dim oLinkDestList As ListDefinition
                                                    ' Inside the source web, the destination list is the
                                                    ' same-titled list in this web, and the list's
                                                    ' RootUrl is swapped in the URL. In another web, the
                                                    ' web is first mapped through ResolvedUrl and the
                                                    ' list is looked up by title there.
                                                    If String.Equals(oLinkWeb.SiteUrl, oSourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                                        oLinkDestList = GetSiteCollectionByName(oLinkList.ListTitle)
                                                        If oLinkDestList IsNot Nothing Then
                                                            oPropertyNode.InnerText = strURL.Replace(oLinkList.RootUrl, oLinkDestList.RootUrl)
                                                        End If
                                                    Else
                                                        Dim destinationWP As String = strURL.Replace(oSourceWeb.ResolvedUrl, ResolvedUrl)
                                                        ' The mapping is applied only when the rewritten URL
                                                        ' lies under this web's ResolvedUrl. A link into an
                                                        ' unrelated web, where Replace changed nothing, is
                                                        ' therefore left as it is.
                                                        If destinationWP.StartsWith(ResolvedUrl) Then
                                                            Dim oDestLinkWeb As SharePointWeb = Connection.FetchSiteData(destinationWP, "", Nothing)
                                                            If oDestLinkWeb IsNot Nothing Then
                                                                oLinkDestList = oDestLinkWeb.GetSiteCollectionByName(oLinkList.ListTitle)
                                                                If oLinkDestList IsNot Nothing Then
                                                                    oPropertyNode.InnerText = strURL.Replace(oLinkList.RootUrl, oLinkDestList.RootUrl)
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.PropertyLogSubject, ResourceStrings.PropertyErrorMessage, ex.Message, xnode.OuterXml)
                                End Try
                            Next
                        End If

                        ' Content, source and frame parts store a URL in a document element rather
                        ' than in a Properties child, so they get their own rewrite in a separate
                        ' Try.
                        If blnContentLink OrElse blnSourceLink OrElse blnFrameLink Then
                            Try
                                Dim staticUrlString As String = String.Empty
                                ' A source-link URL is taken only when SourceMode equals
                                ' LinkModeValue, ignoring case. Otherwise the source text is not
                                ' treated as a URL.
                                If blnContentLink AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ContentLinkElement) IsNot Nothing AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ContentLinkElement).InnerText IsNot Nothing Then
                                    staticUrlString = oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ContentLinkElement).InnerText
                                ElseIf blnSourceLink AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.SourceLinkElement) IsNot Nothing AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.SourceLinkElement).InnerText IsNot Nothing AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.SourceModeElement) IsNot Nothing AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.SourceModeElement).InnerText IsNot Nothing AndAlso String.Equals(oDestPageAspxWPProperties.DocumentElement(ResourceStrings.SourceModeElement).InnerText, ResourceStrings.LinkModeValue, StringComparison.InvariantCultureIgnoreCase) Then
                                    staticUrlString = oDestPageAspxWPProperties.DocumentElement(ResourceStrings.SourceLinkElement).InnerText
                                ElseIf blnFrameLink AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.FrameLinkElement) IsNot Nothing AndAlso oDestPageAspxWPProperties.DocumentElement(ResourceStrings.FrameLinkElement).InnerText IsNot Nothing Then
                                    staticUrlString = oDestPageAspxWPProperties.DocumentElement(ResourceStrings.FrameLinkElement).InnerText
                                End If
                                If Not String.IsNullOrEmpty(staticUrlString) Then
                                    Dim staticUri As New Uri(SharePointConnection.SafeUnescapeUrl(oSourceWeb.SiteUrl))
                                    Dim siteAbsoluteUrl As String = staticUri.GetLeftPart(UriPartial.Authority)
                                    If staticUrlString.StartsWith(ResourceStrings.SlashText) Then
                                        staticUrlString = String.Concat(siteAbsoluteUrl, staticUrlString)
                                    End If
                                    Dim staticUrlObj As SharePointWeb = oSourceWeb.Connection.FetchSiteData(staticUrlString, "", Nothing)
                                    Dim staticUrlList As ListDefinition = staticUrlObj.FindListDefinition(staticUrlString)
                                    Dim objNewDestFile As SharePointWeb
                                    ' There are four cases. A URL in a list of the source web gets
                                    ' the list root swapped. A URL in a list of another web is
                                    ' mapped through ResolvedUrl and the same-titled list. A
                                    ' non-list URL in the source web gets SiteUrl replaced. Any
                                    ' other non-list URL gets its web's SiteUrl replaced by the
                                    ' mapped web's. Frame links are rewritten only in the two
                                    ' non-list cases.
                                    If staticUrlList IsNot Nothing Then
                                        Dim staticUrlDestList As ListDefinition
                                        If String.Equals(staticUrlObj.SiteUrl, oSourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                            staticUrlDestList = GetSiteCollectionByName(staticUrlList.ListTitle)
                                            If staticUrlDestList IsNot Nothing Then
                                                If blnContentLink Then
                                                    oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ContentLinkElement).InnerText = staticUrlString.Replace(staticUrlList.RootUrl, staticUrlDestList.RootUrl)
                                                ElseIf blnSourceLink Then
                                                    oDestPageAspxWPProperties.DocumentElement(ResourceStrings.SourceLinkElement).InnerText = staticUrlString.Replace(staticUrlList.RootUrl, staticUrlDestList.RootUrl)
                                                End If
                                            End If
                                        Else
                                            Dim destinationWP As String = staticUrlString.Replace(oSourceWeb.ResolvedUrl, ResolvedUrl)
                                            If destinationWP.StartsWith(ResolvedUrl) Then
                                                objNewDestFile = Connection.FetchSiteData(destinationWP, "", Nothing)
                                                If objNewDestFile IsNot Nothing Then
                                                    staticUrlDestList = objNewDestFile.GetSiteCollectionByName(staticUrlList.ListTitle)
                                                    If staticUrlDestList IsNot Nothing Then
                                                        If blnContentLink Then
                                                            oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ContentLinkElement).InnerText = staticUrlString.Replace(staticUrlList.RootUrl, staticUrlDestList.RootUrl)
                                                        ElseIf blnSourceLink Then
                                                            oDestPageAspxWPProperties.DocumentElement(ResourceStrings.SourceLinkElement).InnerText = staticUrlString.Replace(staticUrlList.RootUrl, staticUrlDestList.RootUrl)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    ElseIf String.Equals(staticUrlObj.SiteUrl, oSourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                        If blnContentLink Then
                                            oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ContentLinkElement).InnerText = staticUrlString.Replace(oSourceWeb.SiteUrl, SiteUrl)
                                        ElseIf blnSourceLink Then
                                            oDestPageAspxWPProperties.DocumentElement(ResourceStrings.SourceLinkElement).InnerText = staticUrlString.Replace(oSourceWeb.SiteUrl, SiteUrl)
                                        ElseIf blnFrameLink Then
                                            oDestPageAspxWPProperties.DocumentElement(ResourceStrings.FrameLinkElement).InnerText = staticUrlString.Replace(oSourceWeb.SiteUrl, SiteUrl)
                                        End If
                                    Else
                                        Dim destinationWP As String = staticUrlString.Replace(oSourceWeb.ResolvedUrl, ResolvedUrl)
                                        If destinationWP.StartsWith(ResolvedUrl) Then
                                            objNewDestFile = Connection.FetchSiteData(destinationWP, "", Nothing)
                                            If objNewDestFile IsNot Nothing Then
                                                If blnContentLink Then
                                                    oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ContentLinkElement).InnerText = staticUrlString.Replace(staticUrlObj.SiteUrl, objNewDestFile.SiteUrl)
                                                ElseIf blnSourceLink Then
                                                    oDestPageAspxWPProperties.DocumentElement(ResourceStrings.SourceLinkElement).InnerText = staticUrlString.Replace(staticUrlObj.SiteUrl, objNewDestFile.SiteUrl)
                                                ElseIf blnFrameLink Then
                                                    oDestPageAspxWPProperties.DocumentElement(ResourceStrings.FrameLinkElement).InnerText = staticUrlString.Replace(staticUrlObj.SiteUrl, objNewDestFile.SiteUrl)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                ' The whole part XML is logged, and the part continues with
                                ' whichever link text it had when the failure occurred.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.PropertyLogSubject, ResourceStrings.LinkErrorMessage, ex.Message, oDestPageAspxWPProperties.OuterXml)
                            End Try
                        End If

                        If oDestList IsNot Nothing Then
                            ' On 2010 and later, a part whose mapped list id equals this web's id
                            ' is skipped outright with no log line. The list variables are
                            ' cleared here and nothing is recorded for the part.
                            If oSourceWeb.Version.Family >= SPVersionFamily.SharePoint2010 AndAlso Object.Equals(oDestList.ListId, WebId) Then
                                oSourceList = Nothing
                                oDestList = Nothing
                                Continue For
                            End If
                            ' When a Properties element exists, the list id (bare and
                            ' prefixed/suffixed), root folder, default-view id and web id are
                            ' written as uppercase Guid text through SetNodeValueByAttribute. The
                            ' view id points at the destination list's default view, whose
                            ' definition the second pass updates.
                            If xmlNodes IsNot Nothing AndAlso xmlNodes.Count > 0 Then
                                SetNodeValueByAttribute(xmlNodes, ResourceStrings.ListNameElement, oDestList.ListId.ToString().ToUpper())
                                SetNodeValueByAttribute(xmlNodes, ResourceStrings.ListGuidProperty, String.Concat(ResourceStrings.GuidPrefix, oDestList.ListId.ToString().ToUpper(), ResourceStrings.GuidSuffix))
                                SetNodeValueByAttribute(xmlNodes, ResourceStrings.ListIdElement, oDestList.ListId.ToString().ToUpper())
                                SetNodeValueByAttribute(xmlNodes, ResourceStrings.RootFolderProperty, oDestList.RelativeFolderPath)
                                SetNodeValueByAttribute(xmlNodes, ResourceStrings.ViewIdProperty, oDestList.Views.DefaultView.Id.ToString().ToUpper())
                                SetNodeValueByAttribute(xmlNodes, ResourceStrings.WebIdProperty, oDestList.Context.WebId.ToString().ToUpper())
                            Else
                                ' Both ids are wrapped the same way and compared ignoring case. A
                                ' match clears blnProcessImport, so the part is collected rather
                                ' than added.
                                Dim strCurrentWebId As String = String.Concat(ResourceStrings.GuidPrefix, WebId.ToString(), ResourceStrings.GuidSuffix)
                                Dim strDestListId As String = String.Concat(ResourceStrings.GuidPrefix, oDestList.ListId.ToString(), ResourceStrings.GuidSuffix)
                                If String.Equals(strCurrentWebId, strDestListId, StringComparison.InvariantCultureIgnoreCase) Then
                                    blnProcessImport = False
                                End If
                                If oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ListNameElement) IsNot Nothing Then
                                    ' In this element-based branch the Guid text stays lowercase,
                                    ' wrapped with GuidPrefix and GuidSuffix for ListName and bare
                                    ' for ListGuid.
                                    oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ListNameElement).InnerText = String.Concat(ResourceStrings.GuidPrefix, oDestList.ListId.ToString(), ResourceStrings.GuidSuffix)
                                End If
                                ' ListGuid and RootFolder are written through DocumentElement
                                ' children. If either is not a direct child, the exception is
                                ' logged with the part XML and the part proceeds with the values
                                ' written so far.
                                Try
                                    Dim listGuidNodes As XmlNodeList = oDestPageAspxWPProperties.GetElementsByTagName(ResourceStrings.ListGuidProperty)
                                    If listGuidNodes.Count > 0 Then
                                        oDestPageAspxWPProperties.DocumentElement(ResourceStrings.ListGuidProperty).InnerText = oDestList.ListId.ToString()
                                    End If
                                    oDestPageAspxWPProperties.DocumentElement(ResourceStrings.RootFolderElement).InnerText = oDestList.RelativeFolderPath
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.PropertyLogSubject, ResourceStrings.ListPropertyErrorMessage, ex.Message, oDestPageAspxWPProperties.OuterXml)
                                End Try
                            End If
                        ElseIf oSourceList IsNot Nothing AndAlso oDestList Is Nothing Then
                            ' The source part names a list that has no same-titled list in this
                            ' web. The part is reported as missing and routed to the collection
                            ' path.
                            arrlstSuccessErrorLogs.Add(String.Concat(ResourceStrings.ListMissingPrefix, oSourceList.ListTitle, ResourceStrings.ListMissingSuffix))
                            blnProcessImport = False
                        End If

                        Try
                            If blnProcessImport Then
                                blnWebpartAdded = True
                                ' With zone data, the part goes into zone objWebPartInfo.Name at
                                ' objWebPartInfo.Ordinal. A home page also needs its content field
                                ' updated so the new part is referenced there.
                                If objWebPartInfo IsNot Nothing Then
                                    If blnIsHomePage Then
                                        strAddedWpId = destWebMgmtSvc.AddWebPartToZone(strTargetPageServerRelativeURL, oDestPageAspxWPProperties.OuterXml, Storage.Shared, objWebPartInfo.Name, objWebPartInfo.Ordinal)
                                        ' The new part's id is formatted into WebPartMarkupFormat
                                        ' using the invariant culture. That markup is then merged
                                        ' with the page's existing content through
                                        ' PageContentFormat.
                                        Dim strDestWPId As String = String.Format(CultureInfo.InvariantCulture, ResourceStrings.WebPartMarkupFormat, strAddedWpId)
                                        ' The client context is disposed by the Using block. It
                                        ' makes three round trips: load the web's
                                        ' ServerRelativeUrl, load the page's list item fields,
                                        ' then save the updated item.
                                        Using oClientContext As Microsoft.SharePoint.Client.ClientContext = Connection.GetClientContext(SiteUrl)
                                            oClientContext.Load(oClientContext.Web, Function(web) web.ServerRelativeUrl)
                                            oClientContext.ExecuteQuery()
                                            ' The page file path is this web's ServerRelativeUrl
                                            ' followed by HomePageSuffix, matching the suffix test
                                            ' that set blnIsHomePage.
                                            Dim oPageFile As Microsoft.SharePoint.Client.File = oClientContext.Web.GetFileByServerRelativeUrl(String.Concat(oClientContext.Web.ServerRelativeUrl, ResourceStrings.HomePageSuffix))
                                            Dim oListItem1 As Microsoft.SharePoint.Client.ListItem = oPageFile.ListItemAllFields
                                            oClientContext.Load(oListItem1)
                                            oClientContext.ExecuteQuery()
                                            oListItem1.Item(ResourceStrings.PageContentField) = String.Format(ResourceStrings.PageContentFormat, oListItem1.Item(ResourceStrings.PageContentField), strDestWPId)
                                            ' A non-empty article image keeps its FieldUrlValue,
                                            ' with the source ResolvedUrl in its Url replaced by
                                            ' this web's, and is written back before Update.
                                            If oListItem1.Item(ResourceStrings.ArticleImageField) IsNot Nothing Then
                                                Dim strPublishedPublishingArticleImage As String
                                                strPublishedPublishingArticleImage = CType(oListItem1.Item(ResourceStrings.ArticleImageField), Microsoft.SharePoint.Client.FieldUrlValue).Url
                                                Dim fieldUrlval As Microsoft.SharePoint.Client.FieldUrlValue
                                                fieldUrlval = CType(oListItem1.Item(ResourceStrings.ArticleImageField), Microsoft.SharePoint.Client.FieldUrlValue)
                                                fieldUrlval.Url = strPublishedPublishingArticleImage.Replace(oSourceWeb.ResolvedUrl, ResolvedUrl)
                                                oListItem1.Item(ResourceStrings.ArticleImageField) = fieldUrlval
                                            End If
                                            oListItem1.Update()
                                            oClientContext.ExecuteQuery()
                                        End Using
                                        ' Continue For skips the collection path. The enclosing
                                        ' Finally still runs and records the new id with its view
                                        ' XML.
                                        Continue For
                                    End If
                                    strAddedWpId = destWebMgmtSvc.AddWebPartToZone(strTargetPageServerRelativeURL, oDestPageAspxWPProperties.OuterXml, Storage.Shared, objWebPartInfo.Name, objWebPartInfo.Ordinal)
                                    Continue For
                                End If
                                ' Without zone data, a home page gets the part in DefaultZoneId at
                                ' ordinal 0 plus the same content update. Any other page uses
                                ' AddWebPart, which takes no zone or ordinal.
                                If blnIsHomePage Then
                                    strAddedWpId = destWebMgmtSvc.AddWebPartToZone(strTargetPageServerRelativeURL, oDestPageAspxWPProperties.OuterXml, Storage.Shared, ResourceStrings.DefaultZoneId, 0)
                                    Dim strDestWPId As String = String.Format(CultureInfo.InvariantCulture, ResourceStrings.WebPartMarkupFormat, strAddedWpId)
                                    Using oClientContext As Microsoft.SharePoint.Client.ClientContext = Connection.GetClientContext(SiteUrl)
                                        oClientContext.Load(oClientContext.Web, Function(web) web.ServerRelativeUrl)
                                        oClientContext.ExecuteQuery()
                                        Dim oPageFile As Microsoft.SharePoint.Client.File = oClientContext.Web.GetFileByServerRelativeUrl(String.Concat(oClientContext.Web.ServerRelativeUrl, ResourceStrings.HomePageSuffix))
                                        Dim oListItem1 As Microsoft.SharePoint.Client.ListItem = oPageFile.ListItemAllFields
                                        oClientContext.Load(oListItem1)
                                        oClientContext.ExecuteQuery()
                                        oListItem1.Item(ResourceStrings.PageContentField) = String.Format(ResourceStrings.PageContentFormat, oListItem1.Item(ResourceStrings.PageContentField), strDestWPId)
                                        If oListItem1.Item(ResourceStrings.ArticleImageField) IsNot Nothing Then
                                            Dim strPublishedPublishingArticleImage As String
                                            strPublishedPublishingArticleImage = CType(oListItem1.Item(ResourceStrings.ArticleImageField), Microsoft.SharePoint.Client.FieldUrlValue).Url
                                            Dim fieldUrlval As Microsoft.SharePoint.Client.FieldUrlValue
                                            fieldUrlval = CType(oListItem1.Item(ResourceStrings.ArticleImageField), Microsoft.SharePoint.Client.FieldUrlValue)
                                            fieldUrlval.Url = strPublishedPublishingArticleImage.Replace(oSourceWeb.ResolvedUrl, ResolvedUrl)
                                            oListItem1.Item(ResourceStrings.ArticleImageField) = fieldUrlval
                                        End If
                                        oListItem1.Update()
                                        oClientContext.ExecuteQuery()
                                    End Using
                                Else
                                    strAddedWpId = destWebMgmtSvc.AddWebPart(strTargetPageServerRelativeURL, oDestPageAspxWPProperties.OuterXml, Storage.Shared)
                                End If
                                Continue For
                            End If

                            ' The collection path stores the adjusted part XML in ConnectionId and
                            ' _serverPath in Description. It takes ZoneName and the ordinal, as
                            ' text in PartTitle, from the last addWebpartCollection entry with
                            ' this id. The part gets an ImportSucceededSuffix message although it
                            ' was not added to the page.
                            Dim WpCollectionObj As New WebPartDescriptor
                            WpCollectionObj.Description = _serverPath
                            If addWebpartCollection IsNot Nothing AndAlso addWebpartCollection.Count > 0 Then
                                For Each oWebPartEntry As WebPartInfo In addWebpartCollection
                                    If String.Equals(oWebPartEntry.Id.ToString(), strWebPartId) Then
                                        WpCollectionObj.ZoneName = oWebPartEntry.Name
                                        WpCollectionObj.PartTitle = oWebPartEntry.Ordinal.ToString()
                                    End If
                                Next
                            End If
                            WpCollectionObj.ConnectionId = oDestPageAspxWPProperties.OuterXml
                            WebpartCollection.Add(WpCollectionObj)
                            arrlstSuccessErrorLogs.Add(String.Concat(ResourceStrings.ImportPrefix, strWebpartTitle, ResourceStrings.ImportSucceededSuffix))
                            blnProcessImport = True
                            Continue For
                        Catch soapEx As SoapException
                            ' A SOAP fault from the add call is reported with its detail text. The
                            ' part is also collected into WebpartCollection with its zone data so
                            ' the caller can add it again.
                            arrlstSuccessErrorLogs.Add(String.Concat(ResourceStrings.ImportPrefix, strWebpartTitle, ResourceStrings.ErrorSeparator, soapEx.Detail.InnerText))
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.AddWebPartSoapErrorSubject, String.Concat(soapEx.Detail.InnerText, strWebpartTitle, oDestPageAspxWPProperties.OuterXml))
                            Dim errObjWpInfo As New WebPartDescriptor
                            errObjWpInfo.Description = _serverPath
                            If addWebpartCollection IsNot Nothing AndAlso addWebpartCollection.Count > 0 Then
                                For Each oWebPartEntry As WebPartInfo In addWebpartCollection
                                    If String.Equals(oWebPartEntry.Id.ToString(), strWebPartId) Then
                                        errObjWpInfo.ZoneName = oWebPartEntry.Name
                                        errObjWpInfo.PartTitle = oWebPartEntry.Ordinal.ToString()
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.RetryZoneSubject, ResourceStrings.RetryZoneMessage, errObjWpInfo.ZoneName, errObjWpInfo.PartTitle)
                                    End If
                                Next
                            End If
                            errObjWpInfo.ConnectionId = oDestPageAspxWPProperties.OuterXml
                            WebpartCollection.Add(errObjWpInfo)
                            Continue For
                        Catch ex As Exception
                            ' A non-SOAP failure is only reported and logged. Unlike the SOAP
                            ' case, the part is not collected for another attempt.
                            arrlstSuccessErrorLogs.Add(String.Concat(ResourceStrings.ImportPrefix, strWebpartTitle, ResourceStrings.ErrorSeparator, ex.Message))
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.AddWebPartErrorSubject, String.Concat(ex.Message, strWebpartTitle, oDestPageAspxWPProperties.OuterXml))
                            Continue For
                        Finally
                            ' This Finally runs after every outcome of the add Try, including each
                            ' Continue For. It records the entry only once per id and then clears
                            ' the list variables for the next part.
                            If blnWebpartAdded AndAlso Not dictDestPageWebpartGuids.ContainsKey(strAddedWpId.ToString()) Then
                                Dim newWebpartIdInfo As New WebPartContext
                                newWebpartIdInfo.Label = strListViewXml
                                newWebpartIdInfo.Server = oSourceList
                                dictDestPageWebpartGuids.Add(strAddedWpId.ToString(), newWebpartIdInfo)
                            End If
                            oSourceList = Nothing
                            oDestList = Nothing
                        End Try
                    Next
                Catch soapEx As SoapException
                    ' strWebpartTitle still holds the title of the part being processed, or the
                    ' last one seen, so the page-level message names that part.
                    arrlstSuccessErrorLogs.Add(String.Concat(ResourceStrings.ImportPrefix, strWebpartTitle, ResourceStrings.ErrorSeparator, soapEx.Detail.InnerText))
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.PageSoapErrorSubject, String.Concat(soapEx.Detail.InnerText, strWebpartTitle, SiteUrl, ResourceStrings.PageLabel))
                Catch ex As Exception
                    arrlstSuccessErrorLogs.Add(String.Concat(ResourceStrings.ImportPrefix, strWebpartTitle, ResourceStrings.ErrorSeparator, ex.Message))
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.PageErrorSubject, String.Concat(ex.Message, SiteUrl, ResourceStrings.PageLabel))
                Finally
                    Try
                        If objPageFile IsNot Nothing Then
                            objPageFile.ResetStatus()
                            If blnIsHomePage AndAlso objPageFile.IsCheckedOut Then
                                Try
                                    If objPageFile.FileUrl.EndsWith(ResourceStrings.AspxExtension) Then
                                        objPageFile.CheckIn("", CheckInType.MajorCheckin)
                                    Else
                                        objPageFile.CheckIn("", CheckInType.OverwriteCheckin)
                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.CheckInErrorSubject, ex.Message)
                                    objPageFile.CheckIn("", CheckInType.MinorCheckin)
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.CheckInFailedSubject, ex.Message)
                    End Try
                    ' Each proxy is disposed only if it was created, as described where they are
                    ' declared.
                    If sourceWebMgmtSvc IsNot Nothing Then
                        sourceWebMgmtSvc.Dispose()
                    End If
                    If destWebMgmtSvc IsNot Nothing Then
                        destWebMgmtSvc.Dispose()
                    End If
                    addWebpartCollection = Nothing
                End Try

                Try
                    ' The second pass re-reads the parts now on the target page. For each one it
                    ' finds the view XML and source list recorded for its id and pushes that view
                    ' into the destination list. Each part has its own Try, so one failure does
                    ' not stop the rest.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.ViewSyncSubject, ResourceStrings.ViewSyncStarting)
                    Dim DestWpCollectionNode As XmlNode = Nothing
                    If Version.Family = SPVersionFamily.SharePoint2003 Then
                        DestWpCollectionNode = destWebMgmtSvc.GetWebPartProperties(strTargetPageServerRelativeURL, Storage.Shared)
                    Else
                        DestWpCollectionNode = destWebMgmtSvc.GetWebPartProperties2(strTargetPageServerRelativeURL, Storage.Shared, SPWebServiceBehavior.Version3)
                    End If
                    For Each nDestSPWebPartCollectionNode As XmlNode In DestWpCollectionNode
                        Try
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.ViewSyncLogSubject, ResourceStrings.ViewSyncMessage)
                            Dim oViewList As ListDefinition = Nothing
                            ' The id is normalised the same way as in the first pass so it matches
                            ' the Guid.ToString() keys. Parts already on the page before this call
                            ' have no entry, throw here, and are logged and skipped.
                            Dim strAddedDestWpId As String = nDestSPWebPartCollectionNode.Attributes(ResourceStrings.IdAttribute).Value.Replace(ResourceStrings.IdDecoration, ResourceStrings.IdDecorationReplacement)
                            Dim strViewXml As String = dictDestPageWebpartGuids(strAddedDestWpId).Label
                            Dim oViewServer As ListDefinition = dictDestPageWebpartGuids(strAddedDestWpId).Server
                            Dim oViewElement As XmlElement = Nothing
                            Dim strViewName As String = Nothing
                            Dim strPartId As String = String.Empty
                            If Not IsNothing(nDestSPWebPartCollectionNode(ResourceStrings.TitleElement)) Then
                                strWebpartTitle = nDestSPWebPartCollectionNode(ResourceStrings.TitleElement).InnerText
                            End If
                            If Not IsNothing(nDestSPWebPartCollectionNode(ResourceStrings.IdAttribute)) Then
                                ' Drops the first two characters before applying the same
                                ' replacement. Text shorter than two characters throws and is
                                ' logged for this part.
                                strPartId = nDestSPWebPartCollectionNode(ResourceStrings.IdAttribute).InnerText.Substring(2).Replace(ResourceStrings.IdDecoration, ResourceStrings.IdDecorationReplacement)
                            End If
                            If Connection.SharePointVersion > SPVersionFamily.SharePoint2003 Then
                                strWebPartXml = destWebMgmtSvc.GetWebPart2(strTargetPageServerRelativeURL, New Guid(strAddedDestWpId), Storage.Shared, SPWebServiceBehavior.Version3)
                            Else
                                strWebPartXml = destWebMgmtSvc.GetWebPart(strTargetPageServerRelativeURL, New Guid(strAddedDestWpId), Storage.Shared)
                            End If
                            Dim oDestpageAddedWpProperties As New XmlDocument()
                            oDestpageAddedWpProperties.LoadXml(strWebPartXml)
                            ' The view list is resolved by id in this web, not the source web. Its
                            ' ListTitle is logged at once, so an id that resolves to no list ends
                            ' this part with a logged exception.
                            If oDestpageAddedWpProperties.DocumentElement(ResourceStrings.ListNameElement) IsNot Nothing AndAlso oDestpageAddedWpProperties.DocumentElement(ResourceStrings.ListNameElement).InnerText IsNot Nothing Then
                                oViewList = GetSiteCollectionById(oDestpageAddedWpProperties.DocumentElement(ResourceStrings.ListNameElement).InnerText)
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.ViewSyncLogSubject, ResourceStrings.ListFoundMessage, oViewList.ListTitle)
                            End If
                            ' The view name can come from several places, in this order: the View
                            ' element, the Name attribute of the ViewXml root, the ListViewXml
                            ' property, then the View and ViewTitle properties. Each later source
                            ' overwrites the earlier one, so the last one present wins.
                            If oDestpageAddedWpProperties.DocumentElement(ResourceStrings.ViewElement) IsNot Nothing AndAlso oDestpageAddedWpProperties.DocumentElement(ResourceStrings.ViewElement).InnerText IsNot Nothing Then
                                strViewName = oDestpageAddedWpProperties.DocumentElement(ResourceStrings.ViewElement).InnerText
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.ViewSyncLogSubject, ResourceStrings.ViewFoundMessage, strViewName)
                            End If
                            If oDestpageAddedWpProperties.DocumentElement(ResourceStrings.ViewXmlElement) IsNot Nothing AndAlso oDestpageAddedWpProperties.DocumentElement(ResourceStrings.ViewXmlElement).InnerText IsNot Nothing Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.ViewSyncLogSubject, ResourceStrings.ViewXmlFoundMessage)
                                Dim currentChangeDocument As New XmlDocument
                                currentChangeDocument.LoadXml(oDestpageAddedWpProperties.DocumentElement(ResourceStrings.ViewXmlElement).InnerText)
                                strViewName = currentChangeDocument.DocumentElement.GetAttribute(ResourceStrings.ViewNameAttribute)
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.ViewSyncLogSubject, ResourceStrings.ViewNameMessage, strViewName)
                            End If
                            Dim listDestTypeNode As XmlNodeList = oDestpageAddedWpProperties.GetElementsByTagName(ResourceStrings.PropertiesElement)
                            If listDestTypeNode IsNot Nothing And listDestTypeNode.Count > 0 Then
                                For Each lNode As XmlNode In listDestTypeNode(0).ChildNodes
                                    If lNode.Attributes(ResourceStrings.NameAttribute) IsNot Nothing Then
                                        Dim xmlLNode As XmlNode
                                        xmlLNode = lNode
                                        If lNode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.ListViewXmlProperty, StringComparison.InvariantCultureIgnoreCase) Then
                                            ' This overwrites strListViewXml only to read a view
                                            ' name. The view definition applied below is the one
                                            ' stored in the dictionary during the first pass.
                                            strListViewXml = xmlLNode.InnerText
                                            Dim oCheckInCheckOutdoc As New XmlDocument
                                            oCheckInCheckOutdoc.LoadXml(strListViewXml)
                                            strViewName = oCheckInCheckOutdoc.DocumentElement.GetAttribute(ResourceStrings.ViewNameAttribute)
                                        End If
                                        ' A Guid value resolves the list by id and any other text
                                        ' by name, both in this web. This overrides the list from
                                        ' the ListName element.
                                        If (lNode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.ListNameElement) Or lNode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.ListGuidProperty) Or lNode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.ListIdElement)) And (xmlLNode.InnerText IsNot String.Empty) Then
                                            Dim checkGuid As Guid
                                            If System.Guid.TryParse(xmlLNode.InnerText, checkGuid) Then
                                                oViewList = GetSiteCollectionById(lNode.InnerText)
                                            Else
                                                oViewList = GetSiteCollectionByName(xmlLNode.InnerText)
                                            End If
                                        ElseIf (lNode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.ViewElement) Or lNode.Attributes(ResourceStrings.NameAttribute).Value.Equals(ResourceStrings.ViewTitleProperty)) And (xmlLNode.InnerText IsNot String.Empty) Then
                                            strViewName = xmlLNode.InnerText
                                        End If
                                    End If
                                Next
                            End If
                            ' The stored view XML is applied only when a view name was found. An
                            ' empty stored value, for a part that had no view XML, makes LoadXml
                            ' throw, and that is logged for this part.
                            If Not String.IsNullOrEmpty(strViewName) Then
                                Dim oViewDocument As New XmlDocument
                                oViewDocument.LoadXml(strViewXml)
                                oViewElement = oViewDocument.DocumentElement
                                ' ListView2 wraps the stored view's root element with the resolved
                                ' destination list. UpdateListView receives that list, this web,
                                ' the view, its name and the source list recorded in the first
                                ' pass.
                                Dim oListView As New ListView2(oViewElement, oViewList)
                                Connection.ModernCollector.UpdateListView(oViewList, Me, oListView, strViewName, oViewServer, False)
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.ViewSyncLogSubject, ResourceStrings.ViewSyncErrorMessage, ex.Message)
                        End Try
                    Next
                Catch ex As Exception
                    ' Reached if reading the target page's parts fails. The second pass then
                    ' stops, but the first pass's messages are still returned.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.ViewSyncLogSubject, ResourceStrings.ViewsSyncErrorMessage, ex.Message)
                End Try
                ' The message list is returned even when some parts failed. The caller tells
                ' outcomes apart only by the message text.
                Return arrlstSuccessErrorLogs
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.WebPartSyncLogTitle, ResourceStrings.PageErrorSubject, String.Concat(ex.Message, SiteUrl, ResourceStrings.PageLabel))
            End Try
            ' Reached only after an exception escapes to the outer Catch. Callers must handle a
            ' Nothing result as well as a list.
            Return Nothing
        End Function
    End Class
End Namespace
