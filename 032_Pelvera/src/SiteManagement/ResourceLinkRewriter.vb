' Copies the web parts of a source page onto this page through the web part pages SOAP service.
' Along the way it rewrites list references and links so they point at lists and webs of this
' page's web rather than the source web. Control runs in three stages. First it picks copy or
' replace mode from the source's MapSettings and checks the page out when needed. Then it adds
' each source part to this page, and finally it re-reads this page's parts to push each saved view
' definition onto the target list view. The second stage records new part ids in WebPartDic and
' the third stage only finishes parts found there, so parts that could not be placed return
' through maxIDs, id substitutions through sharedWPIds, and user-facing messages through the
' returned list.
Imports System.Xml
Imports System.Web.Services.Protocols
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.WebPartPagesManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports App.SharePointSync
Imports SharePointDefinition

Namespace SiteManagement
    Partial Public Class ResourceLinkRewriter
        Implements IStatusVerifiable, IRemoteObject, IDisposable

        ''' <summary>
        ''' Me is the target page and sourceObj the page being copied from. maxIDs, sharedWPIds and
        ''' mapFile are outputs that the method resets at entry, so any values the caller passes in
        ''' are discarded. maxVersion only decides which page summary, if any, goes into mapFile: 1
        ''' and 0 each add one entry, and any other value adds none. The returned list holds the
        ''' per-part messages built across both the add stage and any failure.
        ''' </summary>
        Public Function SynchronizeWebParts(ByVal sourceObj As ResourceLinkRewriter, ByRef maxIDs As List(Of WebPartDescriptor), ByRef sharedWPIds As String, _
                                            ByVal maxVersion As Integer, ByRef mapFile As List(Of String)) As List(Of String)

            ' The filter is rebuilt at the top of each part iteration from the previous instance;
            ' its TargetName carries the current part's id into the zone match and the
            ' unmapped-descriptor lookups.
            Dim webPartFilter As NameFilter = Nothing
            ' Source and target list for the current part. A target list is only ever found by the
            ' title of a source list, and both are cleared in the per-part Finally or just before
            ' Continue For, so they never carry into the next part.
            Dim sourceManagedMetadata As ListDefinition = Nothing
            Dim targetManagedMetadata As ListDefinition = Nothing
            Dim sourceWebparts As WebPartPagesWebService = Nothing
            Dim targetWebparts As WebPartPagesWebService = Nothing
            Dim webPartsNodeList As XmlNode = Nothing
            Dim sharedPropertiesString As String = String.Empty
            Dim statusText As String = String.Empty
            ' Receives the result of Guid.TryParse only; the parsed value itself is not read, only
            ' whether the text was a GUID.
            Dim parsedId As Guid
            Dim statusMessages As New List(Of String)
            mapFile = New List(Of String)
            Dim sourcePagesWebPartProp As String = String.Empty
            ' Keyed by the string form of each newly added part id. It holds the view XML and
            ' source list needed by the third stage, which can only finish parts whose new id was
            ' stored here.
            Dim WebPartDic As New Dictionary(Of String, WebPartContext)
            Dim stringIds As String = String.Empty
            ' True means the current part should be added. It turns False when a source list has
            ' no same-titled target list or when the old-format list id already equals this page's
            ' list, and it is set back to True only at the end of the not-added branch.
            Dim isMapped As Boolean = True
            ' Marks that an add was attempted for the current part; together with a non-empty
            ' newWebpartId it decides whether the Finally records the part in WebPartDic.
            Dim usingZone As Boolean = False
            Dim isWebPartMapped As Boolean = False
            ' Guid.Empty serves as the "nothing added yet" value; it is reset for each part so a
            ' failed add leaves it empty.
            Dim newWebpartId As New Guid
            Dim oldWebPartID As String = String.Empty
            sharedWPIds = String.Empty
            Dim isCopying As Boolean = False
            Dim isReplacing As Boolean = False
            Dim targetCorrespNode As WebPartInfo = Nothing
            ' A fresh list replaces whatever the caller passed, so maxIDs only ever contains parts
            ' described during this call.
            maxIDs = New List(Of WebPartDescriptor)

            Try
                ' Title or thumbnail settings select replace mode, and that check comes first, so
                ' a MapSettings with both a title and a copy entry is treated as a replacement and
                ' sharedWPIds stays as the empty string set above.
                If sourceObj.MapSettings.ContainsKey(ResourceStrings.TitleColumn()) OrElse sourceObj.MapSettings.ContainsKey(ResourceStrings.ThumbnailColumn()) Then
                    isReplacing = True
                ElseIf sourceObj.MapSettings.ContainsKey(ResourceStrings.CopyColumn()) Then
                    ' The copy column text is kept so that, as each part is re-added, the old part
                    ' id found in it can be swapped for the new one.
                    sharedWPIds = CStr(sourceObj.MapSettings(ResourceStrings.CopyColumn()))
                    isCopying = True
                End If

                ' The page is checked out when replacing or when the parent list forces checkout;
                ' the Finally of the add stage checks it back in according to the same mode flags.
                If isReplacing OrElse ParentList.ForceCheckout Then
                    Me.ResetStatus()
                    ' ResetStatus runs before IsCheckedOut is read, and no checkout is attempted
                    ' when the page is already checked out; success and failure are only logged,
                    ' and the copy continues either way.
                    If Not Me.IsCheckedOut Then
                        If Me.CheckOutPage() Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.CheckOutTitle(), ResourceStrings.CheckOutSucceeded(), PageUrl)
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.CheckOutTitle(), ResourceStrings.CheckOutFailed(), PageUrl)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' A failure while choosing the mode or checking out is logged and the copy still
                ' proceeds, keeping whichever flags were set before the exception.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MapSettingsError(), ex.Message)
            End Try

            Try
                ' Two clients are used: the source one only reads part XML from the source page,
                ' while the target one adds parts to this page and is read again in the third
                ' stage.
                sourceWebparts = New WebPartPagesWebService
                sourceWebparts.Url = SharePointConnection.BuildServiceUrl(sourceObj.ParentWeb.SiteUrl, SharePointConnection.ManagementType.WebPart)
                sourceWebparts.Credentials = sourceObj.Connection.Credentials
                ' Credentials are assigned first and ApplySoapAuthentication then configures the
                ' client for the given site URL, so each client authenticates against its own web.
                sourceObj.Connection.ApplySoapAuthentication(sourceWebparts, sourceObj.ParentWeb.SiteUrl)

                targetWebparts = New WebPartPagesWebService
                targetWebparts.Url = SharePointConnection.BuildServiceUrl(ParentWeb.SiteUrl, SharePointConnection.ManagementType.WebPart)
                targetWebparts.Credentials = Connection.Credentials
                Connection.ApplySoapAuthentication(targetWebparts, ParentWeb.SiteUrl)

                ' For Each over an XmlNode enumerates its child nodes, so each child here is one
                ' web part entry of the source page.
                webPartsNodeList = sourceObj._webPartProperties

                ' RemoveWebParts and GetWebPartXml are called on this page; an empty result yields
                ' the generic summary entry, otherwise the returned text is appended to the
                ' labelled entry.
                If maxVersion = 1 Then
                    Dim managedPropList As String = Me.RemoveWebParts()
                    If String.IsNullOrEmpty(managedPropList) Then
                        mapFile.Add(ResourceStrings.AllWebPartPages())
                    Else
                        mapFile.Add(ResourceStrings.WebPartPagesHaving() & managedPropList)
                    End If
                ElseIf maxVersion = 0 Then
                    Dim displayTemplate As String = Me.GetWebPartXml()
                    If String.IsNullOrEmpty(displayTemplate) Then
                        mapFile.Add(ResourceStrings.WebPartPagesContaining())
                    Else
                        mapFile.Add(ResourceStrings.WebPartPagesTemplate() & displayTemplate)
                    End If
                End If

                ' Each iteration handles one source part from fetch through rewrite to add; an
                ' exception that escapes the per-part handlers leaves the loop through the outer
                ' Catch and skips the remaining parts.
                For Each mappingOfWebPart As XmlNode In webPartsNodeList
                    webPartFilter = New NameFilter(webPartFilter)
                    ' Per-part state is reset here because the same variables are reused across
                    ' iterations and the add branches test them.
                    targetCorrespNode = Nothing
                    stringIds = String.Empty
                    usingZone = False
                    newWebpartId = Guid.Empty
                    ' The id attribute, with ClosingBrace replaced by EmptyText, becomes the match
                    ' key and is later parsed with New Guid, so it must be GUID text after that
                    ' replacement.
                    webPartFilter.TargetName = mappingOfWebPart.Attributes(ResourceStrings.WebPartIdKey()).Value.Replace(ResourceStrings.ClosingBrace(), ResourceStrings.EmptyText())

                    ' Only parts in the core or parser namespace, compared case-insensitively, are
                    ' matched against the zone list; other parts keep targetCorrespNode as Nothing
                    ' and are added without a zone.
                    If mappingOfWebPart.NamespaceURI.Equals(ResourceStrings.CoreNamespace(), StringComparison.InvariantCultureIgnoreCase) Or mappingOfWebPart.NamespaceURI.Equals(ResourceStrings.ParserNamespace(), StringComparison.InvariantCultureIgnoreCase) Then
                        ' The zone list is loaded on first need and then reused for the rest of
                        ' the call; the outer Finally clears it so the next call loads it again.
                        If Me.m_MapWebPartPropertiesList Is Nothing Then
                            Me.LoadZoneWebParts(sourceObj)
                        End If
                        If Not Me.m_MapWebPartPropertiesList Is Nothing Then
                            ' The first WebPartInfo accepted by the filter becomes the zone
                            ' anchor; its Name and Ordinal are later passed to AddWebPartToZone.
                            ' Count and First each enumerate the query.
                            Dim target = From ids In Me.m_MapWebPartPropertiesList Where webPartFilter.MatchesRecordId(ids) Select PassThrough(ids)
                            If Not target Is Nothing AndAlso target.Count > 0 Then
                                targetCorrespNode = target.First()
                            End If
                        End If
                    End If

                    ' The part's title is kept in stringIds only for messages; when it is empty
                    ' the messages fall back to the id.
                    If Not IsNothing(mappingOfWebPart.Item(ResourceStrings.TitleKey())) Then
                        stringIds = mappingOfWebPart.Item(ResourceStrings.TitleKey()).InnerText
                    End If
                    If Not IsNothing(mappingOfWebPart.Item(ResourceStrings.WebPartIdKey())) Then
                        ' The element text loses its first two characters before ClosingBrace is
                        ' replaced, so this requires at least two characters, and Substring throws
                        ' otherwise.
                        oldWebPartID = mappingOfWebPart.Item(ResourceStrings.WebPartIdKey()).InnerText.Substring(2).Replace(ResourceStrings.ClosingBrace(), ResourceStrings.EmptyText())
                    End If

                    ' SharePointVersion above zero selects GetWebPart2 with Version3 behaviour;
                    ' zero or below uses the older GetWebPart. Both read shared storage of the
                    ' source page.
                    If sourceObj.Connection.SharePointVersion > 0 Then
                        sharedPropertiesString = sourceWebparts.GetWebPart2(sourceObj.PageUrl, New Guid(webPartFilter.TargetName), Storage.Shared, SPWebServiceBehavior.Version3)
                    Else
                        sharedPropertiesString = sourceWebparts.GetWebPart(sourceObj.PageUrl, New Guid(webPartFilter.TargetName), Storage.Shared)
                    End If

                    Dim WebpartDocument As New XmlDocument
                    ' The whole part definition is parsed once; every later rewrite edits this
                    ' document, and its OuterXml is what gets added to this page.
                    WebpartDocument.LoadXml(sharedPropertiesString)

                    ' A top-level list id element or, failing that, a list name element is
                    ' resolved by id on the source web; the target list is then looked up by that
                    ' list's title.
                    If Not WebpartDocument.DocumentElement(ResourceStrings.ListIdKey()) Is Nothing AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.ListIdKey()).InnerText Is Nothing Then
                        sourceManagedMetadata = sourceObj.ParentWeb.GetSiteCollectionById(WebpartDocument.DocumentElement(ResourceStrings.ListIdKey()).InnerText)
                        If Not sourceManagedMetadata Is Nothing Then
                            targetManagedMetadata = ParentWeb.GetSiteCollectionByName(sourceManagedMetadata.ListTitle)
                        End If
                    ElseIf Not WebpartDocument.DocumentElement(ResourceStrings.ListNameKey()) Is Nothing AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.ListNameKey()).InnerText Is Nothing Then
                        sourceManagedMetadata = sourceObj.ParentWeb.GetSiteCollectionById(WebpartDocument.DocumentElement(ResourceStrings.ListNameKey()).InnerText)
                        If Not sourceManagedMetadata Is Nothing Then
                            targetManagedMetadata = ParentWeb.GetSiteCollectionByName(sourceManagedMetadata.ListTitle)
                        End If
                    End If

                    ' An embedded XML definition is parsed and re-serialized into
                    ' sourcePagesWebPartProp; a ViewXml property met later in the property loop
                    ' replaces this value.
                    If Not WebpartDocument.DocumentElement(ResourceStrings.XmlDefinitionKey()) Is Nothing AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.XmlDefinitionKey()).InnerText Is Nothing Then
                        Dim xdoc As New XmlDocument
                        xdoc.LoadXml(WebpartDocument.DocumentElement(ResourceStrings.XmlDefinitionKey()).InnerText)
                        sourcePagesWebPartProp = xdoc.DocumentElement.OuterXml.ToString
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.XmlDefinitionKey(), sourcePagesWebPartProp)
                    End If

                    ' These flags steer which property or element gets a link rewrite. Within each
                    ' group below only the first matching marker sets a flag, so at most one of
                    ' the three binding flags and one of the three base-type flags is set.
                    Dim isContentLinkTypeMapProperty As Boolean = False
                    Dim isPageUrlMapProperty As Boolean = False
                    Dim isContentLinkMapProperty As Boolean = False
                    Dim isThumbnailUrlMapProperty As Boolean = False
                    Dim isXmlDefinationMapProperty As Boolean = False
                    Dim isXmlDefinationInline As Boolean = False

                    Dim webPartPropMetadataList As XmlNodeList = WebpartDocument.GetElementsByTagName(ResourceStrings.ParameterBindingsKey())
                    Dim attrValue As String = String.Empty

                    ' Only the first ParameterBindings element is examined, and only its name
                    ' attribute; a part without that attribute sets none of the binding flags.
                    If Not webPartPropMetadataList Is Nothing AndAlso webPartPropMetadataList.Count > 0 AndAlso Not webPartPropMetadataList(0).Attributes(ResourceStrings.NameAttribute()) Is Nothing Then
                        attrValue = webPartPropMetadataList(0).Attributes(ResourceStrings.NameAttribute()).Value

                        If attrValue.Contains(ResourceStrings.PageUrlCoreMarker()) Then
                            isPageUrlMapProperty = True
                        ElseIf attrValue.Contains(ResourceStrings.PageUrlParserMarker()) Then
                            isPageUrlMapProperty = True
                        ElseIf attrValue.Contains(ResourceStrings.ContentLinkMarker()) Then
                            isContentLinkMapProperty = True
                        ElseIf attrValue.Contains(ResourceStrings.ThumbnailMarker()) Then
                            isThumbnailUrlMapProperty = True
                        End If
                    End If

                    ' The base type text picks the document-level link element handled after the
                    ' property loop: image link, content link (content editor) or summary link.
                    If Not WebpartDocument.DocumentElement(ResourceStrings.BaseTypeKey()) Is Nothing AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.BaseTypeKey()).InnerText Is Nothing Then
                        attrValue = WebpartDocument.DocumentElement(ResourceStrings.BaseTypeKey()).InnerText

                        If attrValue.Contains(ResourceStrings.ImageWebPartMarker()) Then
                            isXmlDefinationMapProperty = True
                        ElseIf attrValue.Contains(ResourceStrings.ContentEditorMarker()) Then
                            isXmlDefinationInline = True
                        ElseIf attrValue.Contains(ResourceStrings.SummaryLinkMarker()) Then
                            isContentLinkTypeMapProperty = True
                        End If
                    End If

                    ' mapping the properties
                    Dim XMLProperties As XmlNodeList = WebpartDocument.GetElementsByTagName(ResourceStrings.PropertiesKey())

                    ' Only the first Properties element's children are walked; each child has its
                    ' own Try so one bad property is logged and the rest still get processed.
                    If Not XMLProperties Is Nothing And XMLProperties.Count > 0 Then
                        For Each ParamElement As XmlNode In XMLProperties(0).ChildNodes
                            Dim parampropVal As String = String.Empty
                            Try
                                If Not ParamElement.Attributes(ResourceStrings.NameAttribute()) Is Nothing Then
                                    Dim objElement As XmlNode = ParamElement

                                    ' Stores the view definition of a list-bound part; after the
                                    ' add it is kept in WebPartDic and replayed onto the target
                                    ' list view in the third stage.
                                    If ParamElement.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ViewXmlKey(), StringComparison.InvariantCultureIgnoreCase) Then
                                        sourcePagesWebPartProp = objElement.InnerText
                                    End If

                                    ' Any of the list id, list reference or list name properties
                                    ' re-resolves the source list, overriding what the top-level
                                    ' elements found earlier.
                                    If (ParamElement.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ListIdKey()) Or ParamElement.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ListReferenceKey()) Or ParamElement.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ListNameKey())) And Not objElement.InnerText Is String.Empty Then
                                        ' GUID text is looked up by id, anything else by name;
                                        ' either way the target list is then matched by the source
                                        ' list's title.
                                        If Guid.TryParse(objElement.InnerText, parsedId) Then
                                            sourceManagedMetadata = sourceObj.ParentWeb.GetSiteCollectionById(ParamElement.InnerText)
                                        Else
                                            sourceManagedMetadata = sourceObj.ParentWeb.GetSiteCollectionByName(objElement.InnerText)
                                        End If

                                        If Not sourceManagedMetadata Is Nothing Then
                                            targetManagedMetadata = ParentWeb.GetSiteCollectionByName(sourceManagedMetadata.ListTitle)
                                        End If

                                    ElseIf isPageUrlMapProperty AndAlso ParamElement.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.PageUrlKey()) AndAlso Not String.IsNullOrEmpty(objElement.InnerText) Then
                                        parampropVal = objElement.InnerText

                                    ElseIf isContentLinkMapProperty AndAlso ParamElement.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ContentLinkKey()) AndAlso Not String.IsNullOrEmpty(objElement.InnerText) Then
                                        parampropVal = objElement.InnerText

                                    ElseIf isThumbnailUrlMapProperty AndAlso ParamElement.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ThumbnailKey()) AndAlso Not String.IsNullOrEmpty(objElement.InnerText) Then
                                        parampropVal = objElement.InnerText
                                    End If

                                    If Not String.IsNullOrEmpty(parampropVal) Then

                                        ' GetLeftPart(Authority) keeps just scheme, host and port
                                        ' of the unescaped source site URL, so a relative link can
                                        ' be made absolute against the same server.
                                        Dim objUri As Uri = New Uri(SharePointConnection.SafeUnescapeUrl(sourceObj.ParentWeb.SiteUrl))
                                        Dim siteUrl As String = objUri.GetLeftPart(System.UriPartial.Authority)

                                        ' Only values starting with RelativeUrlPrefix are
                                        ' prefixed; values that are already absolute pass through
                                        ' unchanged.
                                        If parampropVal.StartsWith(ResourceStrings.RelativeUrlPrefix()) Then
                                            parampropVal = siteUrl & parampropVal
                                        End If

                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.LinkUrlLabel(), parampropVal)

                                        ' For a page URL property the web that contains the URL is
                                        ' found on the source side; the property is then set to a
                                        ' web URL, not the original page URL.
                                        If isPageUrlMapProperty Then
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.PageUrlLabel())
                                            Dim sMapScopeGP As SharePointWeb
                                            ' Webs of the SharePoint 2007 family or older are
                                            ' resolved through the legacy collector, newer ones
                                            ' through the modern collector; the target lookup
                                            ' below uses the same rule.
                                            If sourceObj.ParentWeb.Version.Family <= SPVersionFamily.SharePoint2007 Then
                                                sMapScopeGP = sourceObj.ParentWeb.Connection.LegacyCollector.FindWeb(parampropVal, Nothing, False)
                                            Else
                                                sMapScopeGP = sourceObj.ParentWeb.Connection.ModernCollector.FindWeb(parampropVal, Nothing)
                                            End If
                                            If Not sMapScopeGP Is Nothing Then
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.PageUrlLabel(), sMapScopeGP.SiteUrl)
                                                ' A link into the source web itself maps directly to
                                                ' this page's web URL, with no further lookup.
                                                If String.Equals(sMapScopeGP.SiteUrl, sourceObj.ParentWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                                    objElement.InnerText = ParentWeb.SiteUrl
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.PageUrlLabel(), ResourceStrings.SameSiteLabel(), objElement.InnerText)
                                                Else
                                                    ' A link into another web is translated by swapping
                                                    ' resolved URLs: with source resolved URL S and
                                                    ' target T, S/sub/page becomes T/sub/page. The
                                                    ' property is left unchanged when no target web is
                                                    ' found for the swapped URL.
                                                    Dim targetCollectionUrl As String = parampropVal.Replace(sourceObj.ParentWeb.ResolvedUrl, ParentWeb.ResolvedUrl)
                                                    Dim sTargetImageGP As SharePointWeb

                                                    If ParentWeb.Version.Family <= SPVersionFamily.SharePoint2007 Then
                                                        sTargetImageGP = ParentWeb.Connection.LegacyCollector.FindWeb(targetCollectionUrl, Nothing, False)
                                                    Else
                                                        sTargetImageGP = ParentWeb.Connection.ModernCollector.FindWeb(targetCollectionUrl, Nothing)
                                                    End If
                                                    If Not sTargetImageGP Is Nothing Then
                                                        objElement.InnerText = sTargetImageGP.SiteUrl
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.PageUrlLabel(), ResourceStrings.OtherSiteLabel(), objElement.InnerText)
                                                    End If
                                                End If
                                            End If

                                        ElseIf isContentLinkMapProperty OrElse isThumbnailUrlMapProperty Then
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.LinkLabel())
                                            statusText = ""
                                            ' FetchSiteData returns the web holding the URL, and
                                            ' FindListDefinition then picks the list in that web
                                            ' whose root the URL falls under.
                                            Dim sourceLinkGP As SharePointWeb = sourceObj.ParentWeb.Connection.FetchSiteData(parampropVal, statusText, Nothing)
                                            Dim sourceLinkList As ListDefinition = sourceLinkGP.FindListDefinition(parampropVal)
                                            If Not sourceLinkList Is Nothing Then
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.LinkLabel(), sourceLinkList.RootUrl)
                                                ' For a link into the source web itself, the target
                                                ' list is found by title on this page's web and only
                                                ' the list root part of the URL is swapped.
                                                If String.Equals(sourceLinkGP.SiteUrl, sourceObj.ParentWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                                    Dim targetLinkList As ListDefinition = ParentWeb.GetSiteCollectionByName(sourceLinkList.ListTitle)
                                                    If Not targetLinkList Is Nothing Then
                                                        ' Example: with source list root R1 and target list
                                                        ' root R2, R1/folder/item becomes R2/folder/item;
                                                        ' text outside the root is kept.
                                                        objElement.InnerText = parampropVal.Replace(sourceLinkList.RootUrl, targetLinkList.RootUrl)
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.LinkLabel(), ResourceStrings.SameSiteLabel(), objElement.InnerText)
                                                    End If
                                                Else
                                                    ' A link into another web is moved by the
                                                    ' resolved-URL swap, then the same-titled list is
                                                    ' looked up in that target web before swapping list
                                                    ' roots.
                                                    Dim targetCollectionUrl As String = parampropVal.Replace(sourceObj.ParentWeb.ResolvedUrl, ParentWeb.ResolvedUrl)
                                                    statusText = ""
                                                    Dim sTargetLinkGP As SharePointWeb = ParentWeb.Connection.FetchSiteData(targetCollectionUrl, statusText, Nothing)
                                                    If Not sTargetLinkGP Is Nothing Then
                                                        Dim targetLinkList As ListDefinition = sTargetLinkGP.GetSiteCollectionByName(sourceLinkList.ListTitle)
                                                        If Not targetLinkList Is Nothing Then
                                                            objElement.InnerText = parampropVal.Replace(sourceLinkList.RootUrl, targetLinkList.RootUrl)
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.LinkLabel(), ResourceStrings.OtherSiteLabel(), objElement.InnerText)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                            Catch ex As Exception
                                ' The failing property's XML is logged, and the loop goes on with
                                ' the next property, leaving this one as it was.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.PropertyMappingError(), ex.Message, ParamElement.OuterXml)
                            End Try
                        Next
                    End If

                    ' Parts whose base type flagged an image, content editor or summary link get
                    ' their top-level link element rewritten here, inside its own Try so a failure
                    ' only skips this rewrite.
                    If isXmlDefinationMapProperty OrElse isXmlDefinationInline OrElse isContentLinkTypeMapProperty Then
                        Try
                            Dim webPartUrl As String = String.Empty
                            ' Only one URL is chosen, following the flag that was set; the content
                            ' editor link is used only when its content type element equals
                            ' ContentTypeValue, compared case-insensitively.
                            If isXmlDefinationMapProperty AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.ImageLinkKey()) Is Nothing AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.ImageLinkKey()).InnerText Is Nothing Then
                                webPartUrl = WebpartDocument.DocumentElement(ResourceStrings.ImageLinkKey()).InnerText
                            ElseIf isXmlDefinationInline AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.ContentLinkUrlKey()) Is Nothing AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.ContentLinkUrlKey()).InnerText Is Nothing AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.ContentTypeKey()) Is Nothing AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.ContentTypeKey()).InnerText Is Nothing AndAlso String.Equals(WebpartDocument.DocumentElement(ResourceStrings.ContentTypeKey()).InnerText, ResourceStrings.ContentTypeValue(), StringComparison.InvariantCultureIgnoreCase) Then
                                webPartUrl = WebpartDocument.DocumentElement(ResourceStrings.ContentLinkUrlKey()).InnerText
                            ElseIf isContentLinkTypeMapProperty AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.SummaryLinkKey()) Is Nothing AndAlso Not WebpartDocument.DocumentElement(ResourceStrings.SummaryLinkKey()).InnerText Is Nothing Then
                                webPartUrl = WebpartDocument.DocumentElement(ResourceStrings.SummaryLinkKey()).InnerText
                            End If
                            ' The chosen URL is made absolute with the same authority rule used
                            ' for property links before its web and list are looked up.
                            If Not String.IsNullOrEmpty(webPartUrl) Then
                                Dim objUri As Uri = New Uri(SharePointConnection.SafeUnescapeUrl(sourceObj.ParentWeb.SiteUrl))
                                Dim siteUrl As String = objUri.GetLeftPart(System.UriPartial.Authority)
                                If webPartUrl.StartsWith(ResourceStrings.RelativeUrlPrefix()) Then
                                    webPartUrl = siteUrl & webPartUrl
                                End If
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.LinkUrlLabel(), webPartUrl)
                                statusText = ""
                                Dim sourceLinkGP As SharePointWeb = sourceObj.ParentWeb.Connection.FetchSiteData(webPartUrl, statusText, Nothing)
                                Dim sourceLinkList As ListDefinition = sourceLinkGP.FindListDefinition(webPartUrl)
                                ' When the URL falls under a list, list roots are swapped; only
                                ' the image and content editor elements are written in these list
                                ' branches.
                                If Not sourceLinkList Is Nothing Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ListLinkLabel(), sourceLinkList.RootUrl)
                                    ' Same-web links swap to the same-titled list on this page's
                                    ' web; links to other webs first move through the resolved-URL
                                    ' swap.
                                    If String.Equals(sourceLinkGP.SiteUrl, sourceObj.ParentWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                        Dim targetLinkList As ListDefinition = ParentWeb.GetSiteCollectionByName(sourceLinkList.ListTitle)
                                        If Not targetLinkList Is Nothing Then
                                            If isXmlDefinationMapProperty Then
                                                WebpartDocument.DocumentElement(ResourceStrings.ImageLinkKey()).InnerText = webPartUrl.Replace(sourceLinkList.RootUrl, targetLinkList.RootUrl)
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ImageLinkUpdated(), WebpartDocument.DocumentElement(ResourceStrings.ImageLinkKey()).InnerText)
                                            ElseIf isXmlDefinationInline Then
                                                WebpartDocument.DocumentElement(ResourceStrings.ContentLinkUrlKey()).InnerText = webPartUrl.Replace(sourceLinkList.RootUrl, targetLinkList.RootUrl)
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ContentLinkUpdated(), WebpartDocument.DocumentElement(ResourceStrings.ContentLinkUrlKey()).InnerText)
                                            End If
                                        End If
                                    Else
                                        Dim targetCollectionUrl As String = webPartUrl.Replace(sourceObj.ParentWeb.ResolvedUrl, ParentWeb.ResolvedUrl)
                                        statusText = ""
                                        Dim sTargetlinkGP As SharePointWeb = ParentWeb.Connection.FetchSiteData(targetCollectionUrl, statusText, Nothing)
                                        If Not sTargetlinkGP Is Nothing Then
                                            Dim targetLinkList As ListDefinition = sTargetlinkGP.GetSiteCollectionByName(sourceLinkList.ListTitle)
                                            If Not targetLinkList Is Nothing Then
                                                If isXmlDefinationMapProperty Then
                                                    WebpartDocument.DocumentElement(ResourceStrings.ImageLinkKey()).InnerText = webPartUrl.Replace(sourceLinkList.RootUrl, targetLinkList.RootUrl)
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ImageLinkUpdated(), WebpartDocument.DocumentElement(ResourceStrings.ImageLinkKey()).InnerText)
                                                ElseIf isXmlDefinationInline Then
                                                    WebpartDocument.DocumentElement(ResourceStrings.ContentLinkUrlKey()).InnerText = webPartUrl.Replace(sourceLinkList.RootUrl, targetLinkList.RootUrl)
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ContentLinkUpdated(), WebpartDocument.DocumentElement(ResourceStrings.ContentLinkUrlKey()).InnerText)
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf String.Equals(sourceLinkGP.SiteUrl, sourceObj.ParentWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                    If isXmlDefinationMapProperty Then
                                        WebpartDocument.DocumentElement(ResourceStrings.ImageLinkKey()).InnerText = webPartUrl.Replace(sourceObj.ParentWeb.SiteUrl, ParentWeb.SiteUrl)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ImageLinkUpdated(), WebpartDocument.DocumentElement(ResourceStrings.ImageLinkKey()).InnerText)
                                    ElseIf isXmlDefinationInline Then
                                        WebpartDocument.DocumentElement(ResourceStrings.ContentLinkUrlKey()).InnerText = webPartUrl.Replace(sourceObj.ParentWeb.SiteUrl, ParentWeb.SiteUrl)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ContentLinkUpdated(), WebpartDocument.DocumentElement(ResourceStrings.ContentLinkUrlKey()).InnerText)
                                    ElseIf isContentLinkTypeMapProperty Then
                                        WebpartDocument.DocumentElement(ResourceStrings.SummaryLinkKey()).InnerText = webPartUrl.Replace(sourceObj.ParentWeb.SiteUrl, ParentWeb.SiteUrl)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.SummaryLinkUpdated(), WebpartDocument.DocumentElement(ResourceStrings.SummaryLinkKey()).InnerText)
                                    End If
                                Else
                                    Dim targetCollectionUrl As String = webPartUrl.Replace(sourceObj.ParentWeb.ResolvedUrl, ParentWeb.ResolvedUrl)
                                    statusText = ""
                                    Dim sTargetLinkGP As SharePointWeb = ParentWeb.Connection.FetchSiteData(targetCollectionUrl, statusText, Nothing)

                                    If Not sTargetLinkGP Is Nothing Then
                                        If isXmlDefinationMapProperty Then
                                            WebpartDocument.DocumentElement(ResourceStrings.ImageLinkKey()).InnerText = webPartUrl.Replace(sourceLinkGP.SiteUrl, sTargetLinkGP.SiteUrl)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ImageLinkUpdated(), WebpartDocument.DocumentElement(ResourceStrings.ImageLinkKey()).InnerText)
                                        ElseIf isXmlDefinationInline Then
                                            WebpartDocument.DocumentElement(ResourceStrings.ContentLinkUrlKey()).InnerText = webPartUrl.Replace(sourceLinkGP.SiteUrl, sTargetLinkGP.SiteUrl)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ContentLinkUpdated(), WebpartDocument.DocumentElement(ResourceStrings.ContentLinkUrlKey()).InnerText)
                                        ElseIf isContentLinkTypeMapProperty Then
                                            WebpartDocument.DocumentElement(ResourceStrings.SummaryLinkKey()).InnerText = webPartUrl.Replace(sourceLinkGP.SiteUrl, sTargetLinkGP.SiteUrl)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.SummaryLinkUpdated(), WebpartDocument.DocumentElement(ResourceStrings.SummaryLinkKey()).InnerText)
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' Failures are logged with the whole part XML, and the part is still
                            ' added with whatever links were already rewritten.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.LinkMappingError(), ex.Message, WebpartDocument.OuterXml)
                        End Try
                    End If

                    ' A found target list means every list reference in the part is pointed at it;
                    ' a source list with no same-titled target instead makes the part unmappable.
                    If Not targetManagedMetadata Is Nothing Then
                        ' On SharePoint 2010 or later sources, a part whose target list is this
                        ' page's own list is skipped entirely.
                        If sourceObj.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ListMappingTitle(), ResourceStrings.ListCompareLabel(), targetManagedMetadata.ListId, ListId)
                            If Object.Equals(targetManagedMetadata.ListId, ListId) Then
                                ' Continue For sits outside the Try below, so this part is neither
                                ' added nor reported and the Finally below does not run for it.
                                ' sourceManagedMetadata and targetManagedMetadata are therefore
                                ' cleared here before the next part.
                                sourceManagedMetadata = Nothing
                                targetManagedMetadata = Nothing
                                Continue For
                            End If
                        End If
                        ' Newer part XML carries list data as named properties; each is
                        ' overwritten with the target list's values, with GUIDs upper-cased.
                        If Not XMLProperties Is Nothing AndAlso XMLProperties.Count > 0 Then
                            SetNodeTextByAttribute(XMLProperties, ResourceStrings.ListIdKey(), targetManagedMetadata.ListId.ToString().ToUpper())
                            ' The list reference is the target list id wrapped in ListIdPrefix and
                            ' ListIdSuffix, the same wrapping the older format compares below.
                            SetNodeTextByAttribute(XMLProperties, ResourceStrings.ListReferenceKey(), ResourceStrings.ListIdPrefix() & targetManagedMetadata.ListId.ToString().ToUpper() & ResourceStrings.ListIdSuffix())
                            SetNodeTextByAttribute(XMLProperties, ResourceStrings.ListNameKey(), targetManagedMetadata.ListId.ToString().ToUpper())
                            SetNodeTextByAttribute(XMLProperties, ResourceStrings.ListFolderKey(), targetManagedMetadata.RelativeFolderPath)
                            SetNodeTextByAttribute(XMLProperties, ResourceStrings.WebIdKey(), targetManagedMetadata.Views.ParentSite.Id.ToString().ToUpper())
                            SetNodeTextByAttribute(XMLProperties, ResourceStrings.SiteIdKey(), targetManagedMetadata.Context.WebId.ToString().ToUpper())
                        Else
                            ' Older part XML without Properties keeps list data in top-level
                            ' elements. Both this page's list id and the target list id are
                            ' wrapped the same way so they can be compared as text.
                            Dim wepPartString As String = ResourceStrings.ListIdPrefix() & ListId.ToString() & ResourceStrings.ListIdSuffix()
                            Dim CDATAStringValue As String = ResourceStrings.ListIdPrefix() & targetManagedMetadata.ListId.ToString() & ResourceStrings.ListIdSuffix()

                            ' Matching ids, compared case-insensitively, mean the part is not
                            ' added and later raises no status message; it still gets a descriptor
                            ' in maxIDs.
                            If String.Equals(wepPartString, CDATAStringValue, StringComparison.InvariantCultureIgnoreCase) Then
                                isMapped = False
                                isWebPartMapped = True
                            End If
                            WebpartDocument.DocumentElement(ResourceStrings.ListIdKey()).InnerText = ResourceStrings.ListIdPrefix() & targetManagedMetadata.ListId.ToString() & ResourceStrings.ListIdSuffix()

                            Try
                                ' The list reference element is rewritten only when the document
                                ' contains one, while the folder element is written
                                ' unconditionally; failures are logged together with the part XML.
                                Dim ListWebServerRelUrlList As XmlNodeList = WebpartDocument.GetElementsByTagName(ResourceStrings.ListReferenceKey())
                                If ListWebServerRelUrlList.Count > 0 Then
                                    WebpartDocument.DocumentElement(ResourceStrings.ListReferenceKey()).InnerText = targetManagedMetadata.ListId.ToString()
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ListReferenceLabel(), ResourceStrings.ListReferenceUpdated())
                                End If
                                WebpartDocument.DocumentElement(ResourceStrings.FolderKey()).InnerText = targetManagedMetadata.RelativeFolderPath
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ListReferenceLabel(), ex.Message, WebpartDocument.OuterXml)
                            End Try
                        End If
                    ElseIf Not sourceManagedMetadata Is Nothing AndAlso targetManagedMetadata Is Nothing Then
                        ' The message names the source list so the user can see which list had no
                        ' same-titled counterpart on the target web.
                        statusMessages.Add(ResourceStrings.ListNotMappedPrefix() & sourceManagedMetadata.ListTitle & ResourceStrings.ListNotMappedSuffix())
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappingTitle(), ResourceStrings.ListNotMappedPrefix() & sourceManagedMetadata.ListTitle & ResourceStrings.ListNotMappedSuffix())
                        isMapped = False
                    End If

                    Try
                        If isMapped Then
                            ' Set before the add so the Finally knows an add was tried; the part
                            ' is recorded only if a non-empty id also came back.
                            usingZone = True

                            'Adding the webpart to the zone of the corresponding target webpart
                            If Not targetCorrespNode Is Nothing Then

                                If isCopying Then
                                    ' The part is added into the zone and position of the matching
                                    ' zone entry, keeping its layout on the page.
                                    newWebpartId = targetWebparts.AddWebPartToZone(PageUrl, WebpartDocument.OuterXml, Storage.Shared, targetCorrespNode.Name, targetCorrespNode.Ordinal)

                                    ' In copy mode the zone entry's Scope is taken as the old id,
                                    ' and every occurrence of it in sharedWPIds is replaced by the
                                    ' new part id.
                                    oldWebPartID = targetCorrespNode.Scope.ToString()
                                    If Not String.IsNullOrEmpty(sharedWPIds) AndAlso Not String.IsNullOrEmpty(oldWebPartID) Then
                                        sharedWPIds = sharedWPIds.Replace(oldWebPartID, newWebpartId.ToString())
                                    End If
                                ElseIf isReplacing Then

                                    newWebpartId = targetWebparts.AddWebPartToZone(PageUrl, WebpartDocument.OuterXml, Storage.Shared, targetCorrespNode.Name, targetCorrespNode.Ordinal)

                                    oldWebPartID = targetCorrespNode.Scope.ToString()
                                    ' The replacement note embeds the new part id, formatted with
                                    ' the invariant culture so the text does not vary with locale.
                                    Dim strModifiedContent As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, ResourceStrings.ReplacedTitleFormat(), newWebpartId)

                                    ' The client context is opened on this page's web and disposed
                                    ' by Using after the list item update.
                                    Using targetCtx As Microsoft.SharePoint.Client.ClientContext = ParentWeb.Connection.GetClientContext(ParentWeb.SiteUrl)
                                        Dim targetWebPartFile As Microsoft.SharePoint.Client.File = targetCtx.Web.GetFileByServerRelativeUrl(ServerRelativeUrl)
                                        Dim targetListItem As Microsoft.SharePoint.Client.ListItem = targetWebPartFile.ListItemAllFields

                                        ' The list item must be loaded and the query executed
                                        ' before its current title can be read into the new title.
                                        targetCtx.Load(targetListItem)
                                        targetCtx.ExecuteQuery()
                                        ' The new title is built from TitleFormat with the old
                                        ' title and the replacement note as its two arguments.
                                        targetListItem.Item(ResourceStrings.TitleColumn()) = String.Format(ResourceStrings.TitleFormat(), targetListItem.Item(ResourceStrings.TitleColumn()), strModifiedContent)

                                        ' A thumbnail value, when present, keeps its description
                                        ' and only has the source list context's resolved URL
                                        ' replaced by this list context's resolved URL.
                                        If Not targetListItem.Item(ResourceStrings.ThumbnailColumn()) Is Nothing Then
                                            Dim oldThumbnailUrl As String = CType(targetListItem.Item(ResourceStrings.ThumbnailColumn()), Microsoft.SharePoint.Client.FieldUrlValue).Url
                                            Dim targetThumbnailUrl As Microsoft.SharePoint.Client.FieldUrlValue = CType(targetListItem.Item(ResourceStrings.ThumbnailColumn()), Microsoft.SharePoint.Client.FieldUrlValue)
                                            targetThumbnailUrl.Url = oldThumbnailUrl.Replace(sourceObj.ParentList.Context.ResolvedUrl, ParentList.Context.ResolvedUrl)
                                            targetListItem.Item(ResourceStrings.ThumbnailColumn()) = targetThumbnailUrl
                                        End If

                                        ' Update only queues the change; the second ExecuteQuery
                                        ' sends the new title and thumbnail to the server.
                                        targetListItem.Update()
                                        targetCtx.ExecuteQuery()
                                    End Using

                                Else
                                    newWebpartId = targetWebparts.AddWebPartToZone(PageUrl, WebpartDocument.OuterXml, Storage.Shared, targetCorrespNode.Name, targetCorrespNode.Ordinal)
                                End If

                            Else
                                If isCopying Then
                                    ' Without a zone match the part is added without zone
                                    ' information. In copy mode the old id used is the one read
                                    ' from the part's id element.
                                    newWebpartId = targetWebparts.AddWebPart(PageUrl, WebpartDocument.OuterXml, Storage.Shared)

                                    If Not String.IsNullOrEmpty(sharedWPIds) AndAlso Not String.IsNullOrEmpty(oldWebPartID) Then
                                        sharedWPIds = sharedWPIds.Replace(oldWebPartID, newWebpartId.ToString())
                                    End If

                                ElseIf isReplacing Then

                                    ' On SharePoint 2007 sources a replacement is added without a
                                    ' zone; newer sources place it in DefaultZoneId at position 0.
                                    If sourceObj.ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 Then
                                        newWebpartId = targetWebparts.AddWebPart(PageUrl, WebpartDocument.OuterXml, Storage.Shared)
                                    Else
                                        newWebpartId = targetWebparts.AddWebPartToZone(PageUrl, WebpartDocument.OuterXml, Storage.Shared, ResourceStrings.DefaultZoneId(), 0)
                                    End If

                                    Dim strModifiedContent As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, ResourceStrings.ReplacedTitleFormat(), newWebpartId)

                                    Using targetCtx As Microsoft.SharePoint.Client.ClientContext = ParentWeb.Connection.GetClientContext(ParentWeb.SiteUrl)
                                        Dim targetWebPartFile As Microsoft.SharePoint.Client.File = targetCtx.Web.GetFileByServerRelativeUrl(ServerRelativeUrl)
                                        Dim targetListItem As Microsoft.SharePoint.Client.ListItem = targetWebPartFile.ListItemAllFields

                                        targetCtx.Load(targetListItem)
                                        targetCtx.ExecuteQuery()
                                        targetListItem.Item(ResourceStrings.TitleColumn()) = String.Format(ResourceStrings.TitleFormat(), targetListItem.Item(ResourceStrings.TitleColumn()), strModifiedContent)

                                        If Not targetListItem.Item(ResourceStrings.ThumbnailColumn()) Is Nothing Then
                                            Dim oldThumbnailUrl As String = CType(targetListItem.Item(ResourceStrings.ThumbnailColumn()), Microsoft.SharePoint.Client.FieldUrlValue).Url
                                            Dim targetThumbnailUrl As Microsoft.SharePoint.Client.FieldUrlValue = CType(targetListItem.Item(ResourceStrings.ThumbnailColumn()), Microsoft.SharePoint.Client.FieldUrlValue)
                                            targetThumbnailUrl.Url = oldThumbnailUrl.Replace(sourceObj.ParentList.Context.ResolvedUrl, ParentList.Context.ResolvedUrl)
                                            targetListItem.Item(ResourceStrings.ThumbnailColumn()) = targetThumbnailUrl
                                        End If

                                        targetListItem.Update()
                                        targetCtx.ExecuteQuery()
                                    End Using

                                Else
                                    ' Neither copying nor replacing: the part is simply appended
                                    ' to this page.
                                    newWebpartId = targetWebparts.AddWebPart(PageUrl, WebpartDocument.OuterXml, Storage.Shared)
                                End If
                            End If
                        Else

                            ' A part that was not added is described for the caller with its zone,
                            ' position, page title and full XML so it can be placed later.
                            Dim webIdList As New WebPartDescriptor
                            webIdList.Description = Title
                            If Not Me.m_MapWebPartPropertiesList Is Nothing Then
                                For Each mapId As WebPartInfo In Me.m_MapWebPartPropertiesList
                                    ' The zone entry is matched by comparing its id text to
                                    ' TargetName exactly, case included; without a match ZoneName
                                    ' and PartTitle stay unset.
                                    If String.Equals(mapId.Id.ToString(), webPartFilter.TargetName) Then
                                        webIdList.ZoneName = mapId.Name
                                        webIdList.PartTitle = mapId.Ordinal.ToString()
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.UnmappedWebPartTitle(), ResourceStrings.ZoneLabel(), webIdList.ZoneName, webIdList.PartTitle)
                                    End If
                                Next
                            End If
                            webIdList.ConnectionId = WebpartDocument.OuterXml
                            maxIDs.Add(webIdList)

                            ' Parts skipped because they point at this page's own list get no
                            ' status message; other skipped parts are reported by title, or by id
                            ' when the title is empty.
                            If Not isWebPartMapped Then
                                If String.IsNullOrEmpty(stringIds) Then
                                    statusMessages.Add(ResourceStrings.WebPartPrefix() & webPartFilter.TargetName & ResourceStrings.NotMappedSuffix())
                                Else
                                    statusMessages.Add(ResourceStrings.WebPartPrefix() & stringIds & ResourceStrings.NotMappedSuffix())
                                End If
                            End If
                            ' Restores the default so the next part is added unless its own list
                            ' mapping fails.
                            isMapped = True
                        End If
                    Catch se As SoapException
                        ' A SOAP fault during the add is reported with the fault detail, and the
                        ' part is described in maxIDs like a skipped part.
                        statusMessages.Add(ResourceStrings.WebPartPrefix() & stringIds & ResourceStrings.CouldNotAddText() & se.Detail.InnerText)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.AddWebPartSoapError(), se.Detail.InnerText & stringIds & WebpartDocument.OuterXml)

                        Dim webIdList As New WebPartDescriptor
                        webIdList.Description = Title
                        If Not Me.m_MapWebPartPropertiesList Is Nothing Then
                            For Each mapId As WebPartInfo In Me.m_MapWebPartPropertiesList
                                If String.Equals(mapId.Id.ToString(), webPartFilter.TargetName) Then
                                    webIdList.ZoneName = mapId.Name
                                    webIdList.PartTitle = mapId.Ordinal.ToString()
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.FailedWebPartTitle(), ResourceStrings.ZoneLabel(), webIdList.ZoneName, webIdList.PartTitle)
                                    ' In copy mode the descriptor is marked hidden and carries the
                                    ' zone entry's Scope and the current sharedWPIds text, so the
                                    ' caller can retry the id substitution later.
                                    If isCopying Then
                                        webIdList.IsHidden = True
                                        webIdList.ContentId = mapId.Scope.ToString()
                                        webIdList.PageUrl = sharedWPIds
                                    End If
                                End If
                            Next
                        End If
                        webIdList.ConnectionId = WebpartDocument.OuterXml
                        maxIDs.Add(webIdList)
                    Catch ex As Exception
                        ' Any other add failure only produces a message and a log entry; unlike a
                        ' SOAP fault, no descriptor is added to maxIDs.
                        statusMessages.Add(ResourceStrings.WebPartPrefix() & stringIds & ResourceStrings.CouldNotAddText() & ex.Message)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.AddWebPartError(), ex.Message & stringIds & WebpartDocument.OuterXml)
                    Finally
                        ' usingZone is set before the add call, but newWebpartId is cleared for
                        ' each part, so a part whose add throws is not recorded here.
                        ' Dictionary.Add throws on a key already present, and that exception
                        ' leaves the loop through the outer handler.
                        If usingZone = True AndAlso newWebpartId <> Guid.Empty Then
                            ' The saved view XML and source list let the third stage rebuild the
                            ' list view of the newly added part.
                            Dim webPartTargetObj As New WebPartContext
                            webPartTargetObj.Label = sourcePagesWebPartProp
                            webPartTargetObj.Server = sourceManagedMetadata
                            WebPartDic.Add(newWebpartId.ToString(), webPartTargetObj)
                        End If
                        ' Cleared here so the next part starts without a list; Continue For paths
                        ' clear them separately.
                        sourceManagedMetadata = Nothing
                        targetManagedMetadata = Nothing
                    End Try
                Next
            Catch ex As SoapException
                ' A SOAP fault outside the per-part handlers ends the whole loop; stringIds still
                ' names the part being processed when it happened.
                statusMessages.Add(ResourceStrings.WebPartPrefix() & stringIds & ResourceStrings.CouldNotAddText() & ex.Detail.InnerText)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.CopySoapError(), ex.Detail.InnerText & stringIds & PageUrl)

            Catch ex As Exception
                statusMessages.Add(ResourceStrings.WebPartPrefix() & stringIds & ResourceStrings.CouldNotAddText() & ex.Message)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.CopyError(), ex.Message & PageUrl)
            Finally
                Try
                    ' The check-in step reruns ResetStatus and then checks in only if the page is
                    ' still checked out.
                    Me.ResetStatus()
                    If Me.IsCheckedOut Then

                        'Check in the webpart page that was checked out for the replacement
                        If isReplacing Then
                            Try
                                ' In replace mode files ending in PageExtension get a major
                                ' check-in and other files an overwrite check-in; if that fails, a
                                ' minor check-in is tried after logging.
                                If FileName.EndsWith(ResourceStrings.PageExtension()) Then
                                    Me.CheckInPage("", CheckInType.MajorCheckin)
                                Else
                                    Me.CheckInPage("", CheckInType.OverwriteCheckin)
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.CheckInError(), ex.Message)
                                Me.CheckInPage("", CheckInType.MinorCheckin)
                            End Try
                        ElseIf Not isCopying Then
                            Me.CheckInPage("", CheckInType.OverwriteCheckin)
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.CheckInFailed(), ex.Message & PageUrl)
                End Try
                sourceWebparts.Dispose()
                targetWebparts.Dispose()
                ' Clearing the zone list cache makes the next call load it again for its own
                ' source page.
                Me.m_MapWebPartPropertiesList = Nothing
            End Try

            Try
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ZoneMappingStart())
                ' This page's part list is reloaded so the parts just added, under their new ids,
                ' appear in the enumeration.
                Me.LoadWebPartProperties()

                ' Each part gets its own Try, so one failure is logged and the remaining parts are
                ' still processed.
                For Each ZonePagesWebPartUrl As XmlNode In Me._webPartProperties
                    Try
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ZoneWebPartLabel())
                        Dim ZoneMapMM As ListDefinition = Nothing
                        Dim webPartid As String = ZonePagesWebPartUrl.Attributes(ResourceStrings.WebPartIdKey()).Value.Replace(ResourceStrings.ClosingBrace(), ResourceStrings.EmptyText())
                        ' Parts not added during this call, such as those already on the page,
                        ' have no WebPartDic entry; the lookup throws and the part is logged and
                        ' skipped.
                        Dim zoneViewXml As String = WebPartDic(webPartid).Label
                        Dim zoneSourceList As ListDefinition = WebPartDic(webPartid).Server
                        Dim targetZone As XmlElement = Nothing
                        Dim targetSPZoneId As String = Nothing

                        If Not IsNothing(ZonePagesWebPartUrl.Item(ResourceStrings.TitleKey())) Then
                            stringIds = ZonePagesWebPartUrl.Item(ResourceStrings.TitleKey()).InnerText
                        End If
                        If Not IsNothing(ZonePagesWebPartUrl.Item(ResourceStrings.WebPartIdKey())) Then
                            oldWebPartID = ZonePagesWebPartUrl.Item(ResourceStrings.WebPartIdKey()).InnerText.Substring(2).Replace(ResourceStrings.ClosingBrace(), ResourceStrings.EmptyText())
                        End If
                        ' The part is read back from this page, so its XML reflects what the
                        ' server stored after the add, including the view it created.
                        If Connection.SharePointVersion > 0 Then
                            sharedPropertiesString = targetWebparts.GetWebPart2(PageUrl, New Guid(webPartid), Storage.Shared, SPWebServiceBehavior.Version3)
                        Else
                            sharedPropertiesString = targetWebparts.GetWebPart(PageUrl, New Guid(webPartid), Storage.Shared)
                        End If

                        Dim ZoneTargetWebpartDoc As New XmlDocument
                        ZoneTargetWebpartDoc.LoadXml(sharedPropertiesString)

                        ' The list is resolved on this page's web, since the part was already
                        ' rewritten to point at the target list.
                        If Not ZoneTargetWebpartDoc.DocumentElement(ResourceStrings.ListIdKey()) Is Nothing AndAlso Not ZoneTargetWebpartDoc.DocumentElement(ResourceStrings.ListIdKey()).InnerText Is Nothing Then
                            ZoneMapMM = ParentWeb.GetSiteCollectionById(ZoneTargetWebpartDoc.DocumentElement(ResourceStrings.ListIdKey()).InnerText)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ZoneListLabel(), ZoneMapMM.ListTitle)
                        End If

                        ' Several sources can set the view id: zone element, XML definition,
                        ' ViewXml property, and zone properties, in that order. Each later one
                        ' found overwrites the earlier value.
                        If Not ZoneTargetWebpartDoc.DocumentElement(ResourceStrings.ZoneIdKey()) Is Nothing AndAlso Not ZoneTargetWebpartDoc.DocumentElement(ResourceStrings.ZoneIdKey()).InnerText Is Nothing Then
                            targetSPZoneId = ZoneTargetWebpartDoc.DocumentElement(ResourceStrings.ZoneIdKey()).InnerText
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ZoneIdLabel(), targetSPZoneId)
                        End If

                        If Not ZoneTargetWebpartDoc.DocumentElement(ResourceStrings.XmlDefinitionKey()) Is Nothing AndAlso Not ZoneTargetWebpartDoc.DocumentElement(ResourceStrings.XmlDefinitionKey()).InnerText Is Nothing Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.XmlDefinitionFound())
                            Dim xdoc As New XmlDocument
                            xdoc.LoadXml(ZoneTargetWebpartDoc.DocumentElement(ResourceStrings.XmlDefinitionKey()).InnerText)
                            targetSPZoneId = xdoc.DocumentElement.GetAttribute(ResourceStrings.IdAttribute())
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.XmlDefinitionZoneId(), targetSPZoneId)
                        End If

                        Dim WebpartPropMetadataList As XmlNodeList = ZoneTargetWebpartDoc.GetElementsByTagName(ResourceStrings.PropertiesKey())

                        If Not WebpartPropMetadataList Is Nothing And WebpartPropMetadataList.Count > 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.PropertiesFound())

                            For Each Paramelement1 As XmlNode In WebpartPropMetadataList(0).ChildNodes

                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.PropertyLabel())

                                If Not Paramelement1.Attributes(ResourceStrings.NameAttribute()) Is Nothing Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.PropertyNameLabel())

                                    Dim propertyNode As XmlNode = Paramelement1
                                    ' The ViewXml property is parsed here, and its root element's
                                    ' id attribute gives the view id.
                                    If Paramelement1.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ViewXmlKey(), StringComparison.InvariantCultureIgnoreCase) Then
                                        sourcePagesWebPartProp = propertyNode.InnerText
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ViewXmlLabel(), sourcePagesWebPartProp)

                                        Dim ZonePageParamtersTargetDoc As New XmlDocument
                                        ZonePageParamtersTargetDoc.LoadXml(sourcePagesWebPartProp)
                                        targetSPZoneId = ZonePageParamtersTargetDoc.DocumentElement.GetAttribute(ResourceStrings.IdAttribute())
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ViewXmlZoneId(), targetSPZoneId)
                                    End If

                                    ' A list property re-resolves the target list by id when it is
                                    ' GUID text, otherwise by name, overriding what the top-level
                                    ' element gave.
                                    If (Paramelement1.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ListIdKey()) Or Paramelement1.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ListReferenceKey()) Or Paramelement1.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ListNameKey())) And Not propertyNode.InnerText Is String.Empty Then

                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ListPropertyLabel())

                                        If Guid.TryParse(propertyNode.InnerText, parsedId) Then
                                            ZoneMapMM = ParentWeb.GetSiteCollectionById(Paramelement1.InnerText)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ListByIdLabel(), ZoneMapMM.ListTitle)
                                        Else
                                            ZoneMapMM = ParentWeb.GetSiteCollectionByName(propertyNode.InnerText)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ListByNameLabel(), ZoneMapMM.ListTitle)
                                        End If
                                    ElseIf (Paramelement1.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ZoneIdKey()) Or Paramelement1.Attributes(ResourceStrings.NameAttribute()).Value.Equals(ResourceStrings.ZoneIdAlternateKey())) And Not propertyNode.InnerText Is String.Empty Then
                                        ' The value comes from this property node.
                                        targetSPZoneId = propertyNode.InnerText
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ZonePropertyLabel(), targetSPZoneId)
                                    End If
                                End If
                            Next
                        End If

                        ' Only parts with a known view id are updated; without one the saved view
                        ' is left unused.
                        If Not String.IsNullOrEmpty(targetSPZoneId) Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ZoneMappedLabel())

                            Dim targetXmlDoc As New XmlDocument
                            ' The view XML saved from the source part in the add stage is parsed
                            ' here, and its root becomes the view definition applied to the
                            ' target.
                            targetXmlDoc.LoadXml(zoneViewXml)
                            targetZone = targetXmlDoc.DocumentElement

                            ' The source view definition is bound to the target list so its
                            ' settings can be written to the view identified by targetSPZoneId.
                            Dim ZonePageObj As New ListView2(targetZone, ZoneMapMM)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ViewMappedLabel(), ZonePageObj.Title)
                            ' The modern collector updates the target list's view from the source
                            ' definition, receiving the source list as well, with the final flag
                            ' passed as False.
                            ParentWeb.Connection.ModernCollector.UpdateListView(ZoneMapMM, ParentWeb, ZonePageObj, targetSPZoneId, zoneSourceList, False)

                        End If
                    Catch ex As Exception
                        ' Per-part failures are logged with the exception message only, and
                        ' processing continues with the next part.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ZoneWebPartError(), ex.Message)
                    End Try
                Next
            Catch ex As Exception
                ' A failure outside the per-part handler, such as while reloading this page's
                ' parts, ends the third stage and is only logged.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.ZoneMappingTitle(), ResourceStrings.ZoneMappingError(), ex.Message)
            End Try
            ' Only messages collected for the add stage are returned; failures in the third stage
            ' appear only in the log.
            Return statusMessages
        End Function

    End Class
End Namespace
