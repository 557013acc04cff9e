' Rewrites an XML definition so that the lists, webs, folders and paths it references in a source
' web point at the matching objects in a target web. It also supplies shared helpers that split,
' escape and resolve values built around the ResourceStrings.Α() marker. TryRewriteXml loads the
' XML and sets type flags from two places in the document. It then rewrites link properties one by
' one, rewrites a single page, file or link path, and finally stamps the target list's identifiers
' back into the document. The smaller functions are independent, except that EscapeRpcValue and
' ResolveDisplayName build on StripPrefix and GetBeforeMarker.
Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports App.SharePointSync
Imports SharePointDefinition

Namespace SiteManagement
    Partial Public Class ResourceLinkRewriter
        Implements IStatusVerifiable, IRemoteObject, IDisposable

        ''' <summary>
        ''' Returns False only when a source list was resolved but no list with its title exists in
        ''' the target web; every other outcome, including handled exceptions, returns True.
        ''' resultXml is filled only if the outer Try reaches its end, so an exception caught at the
        ''' bottom leaves it empty while the result is still True. LoadXml runs before the Try, so
        ''' malformed input throws to the caller instead of being logged.
        ''' </summary>
        Public Shared Function TryRewriteXml(ByVal webPartXml As String, ByVal sourceWeb As SharePointWeb, ByVal targetWeb As SharePointWeb, ByVal contextInfo As String, ByRef resultXml As String) As Boolean

            Dim success As Boolean
            Dim sourceList As ListDefinition = Nothing
            Dim targetList As ListDefinition = Nothing

            ' Starts as True and is cleared in exactly one place, the missing-target-list branch
            ' near the end.
            success = True
            resultXml = String.Empty
            Dim xmlDoc = New XmlDocument()
            xmlDoc.LoadXml(webPartXml)

            Dim isWebLink, isListLink, isPagePath, isFolderLink As Boolean
            Dim propertyNodes As XmlNodeList
            Dim isFilePath, isLinkPath As Boolean

            Dim typeNodes As XmlNodeList
            Dim typeName As String

            Try
                ' A list id on the root element gives the first guess for sourceList and
                ' targetList. Matching properties in the loop below can replace both, and the last
                ' match wins.
                If xmlDoc.DocumentElement.[Item](ResourceStrings.ªζ()) IsNot Nothing AndAlso xmlDoc.DocumentElement.[Item](ResourceStrings.ªζ()).InnerText IsNot Nothing Then
                    sourceList = sourceWeb.GetSiteCollectionById(xmlDoc.DocumentElement.[Item](ResourceStrings.ªζ()).InnerText)
                    If sourceList IsNot Nothing Then
                        ' Target lists are matched by the source list's title, not its id, because
                        ' ids differ between webs.
                        targetList = targetWeb.GetSiteCollectionByName(sourceList.ListTitle)
                    End If
                End If
                ' The flags fall into two groups. Web, list and folder come from the type
                ' attribute and drive the per-property loop. Page, file and link come from a root
                ' child element and drive the single-path rewrite later.
                isLinkPath = False
                isWebLink = False
                isListLink = False
                isFolderLink = False
                isPagePath = False
                isFilePath = False
                typeNodes = xmlDoc.GetElementsByTagName(ResourceStrings.ªκ())
                typeName = String.Empty

                ' Only the first element with the ResourceStrings.ªκ() tag is inspected, and only
                ' if it carries the ResourceStrings.erq() attribute.
                If typeNodes IsNot Nothing AndAlso typeNodes.Count > 0 AndAlso typeNodes(0).Attributes.[Item](ResourceStrings.erq()) IsNot Nothing Then
                    typeName = typeNodes(0).Attributes.[Item](ResourceStrings.erq()).Value
                    ' The checks use substring tests in ElseIf order, so a name that contains
                    ' several of these strings takes the first match. Two different strings both
                    ' set isWebLink.
                    If typeName.Contains(ResourceStrings.ªλ()) Then
                        isWebLink = True
                    ElseIf typeName.Contains(ResourceStrings.ªμ()) Then
                        isWebLink = True
                    ElseIf typeName.Contains(ResourceStrings.ªν()) Then
                        isListLink = True
                    ElseIf typeName.Contains(ResourceStrings.ªξ()) Then
                        isFolderLink = True
                    End If
                End If

                ' typeName is reused here for the root child's text, which replaces the value read
                ' from the type attribute above.
                If xmlDoc.DocumentElement.[Item](ResourceStrings.ªο()) IsNot Nothing AndAlso xmlDoc.DocumentElement.[Item](ResourceStrings.ªο()).InnerText IsNot Nothing Then
                    typeName = xmlDoc.DocumentElement.[Item](ResourceStrings.ªο()).InnerText
                    If typeName.Contains(ResourceStrings.ªπ()) Then
                        isPagePath = True
                    ElseIf typeName.Contains(ResourceStrings.ªρ()) Then
                        isFilePath = True
                    ElseIf typeName.Contains(ResourceStrings.ªς()) Then
                        isLinkPath = True
                    End If
                End If


                ' Only the children of the first matching element are walked. Each child is
                ' handled inside its own Try, so one bad property is logged and skipped without
                ' stopping the rest.
                propertyNodes = xmlDoc.GetElementsByTagName(ResourceStrings.ªσ())
                If Not propertyNodes Is Nothing And propertyNodes.Count > 0 Then
                    For Each propNode As XmlNode In propertyNodes(0).ChildNodes
                        Dim linkUrl As String = String.Empty
                        Try
                            If propNode.Attributes.[Item](ResourceStrings.erq()) IsNot Nothing Then
                                Dim valueNode As XmlNode = propNode
                                ' Three property names identify a list reference. When one of them
                                ' has text, it re-resolves sourceList and targetList instead of
                                ' being treated as a link.
                                If (propNode.Attributes.Item(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªζ()) Or propNode.Attributes.Item(ResourceStrings.erq()).Value.Equals(ResourceStrings.ggc()) Or propNode.Attributes.Item(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªη())) And valueNode.InnerText IsNot String.Empty Then
                                    Dim parsedId As Guid

                                    ' The text may be a GUID or a list name. For example, a
                                    ' 36-character GUID string resolves by id, while any other
                                    ' text resolves by name.
                                    Dim isGuid As Boolean = Guid.TryParse(valueNode.InnerText, parsedId)

                                    If isGuid Then
                                        sourceList = sourceWeb.GetSiteCollectionById(propNode.InnerText)

                                    Else
                                        sourceList = sourceWeb.GetSiteCollectionByName(valueNode.InnerText)

                                    End If

                                    If sourceList IsNot Nothing Then
                                        targetList = targetWeb.GetSiteCollectionByName(sourceList.ListTitle)
                                    End If
                                ElseIf (isWebLink = True) Then
                                    If propNode.Attributes.Item(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªυ()) Then
                                        If Not String.IsNullOrEmpty(valueNode.InnerText) Then
                                            linkUrl = valueNode.InnerText
                                        End If
                                    End If

                                ElseIf (isListLink = True) Then
                                    If propNode.Attributes.Item(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªφ()) Then
                                        If Not String.IsNullOrEmpty(valueNode.InnerText) Then
                                            linkUrl = valueNode.InnerText
                                        End If
                                    End If

                                ElseIf (isFolderLink = True) Then
                                    If propNode.Attributes.Item(ResourceStrings.erq()).Value.Equals(ResourceStrings.ªχ()) Then
                                        If Not String.IsNullOrEmpty(valueNode.InnerText) Then
                                            linkUrl = valueNode.InnerText
                                        End If
                                    End If

                                End If

                                ' linkUrl stays empty unless one of the three link branches found
                                ' non-empty text, so list-reference properties never reach the
                                ' rewrite below.
                                If Not String.IsNullOrEmpty(linkUrl) Then

                                    ' GetLeftPart(UriPartial.Authority) keeps the scheme, host and
                                    ' port of the source site. Prefixing that onto a link that
                                    ' starts with ResourceStrings.Ψ() turns it into an absolute
                                    ' URL before it is resolved.
                                    Dim authorityUri = New Uri(SharePointConnection.SafeUnescapeUrl(sourceWeb.SiteUrl))
                                    Dim authority As String = authorityUri.GetLeftPart(UriPartial.Authority)

                                    If (linkUrl.StartsWith(ResourceStrings.Ψ())) Then
                                        linkUrl = authority & linkUrl
                                    End If
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbo(), linkUrl)

                                    If (isWebLink = True) Then

                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbp())


                                        Dim Src_obj As SharePointWeb
                                        ' Version.jkm at or below 1 selects LegacyCollector, which
                                        ' takes an extra Boolean argument. Any higher value
                                        ' selects ModernCollector. The same split is repeated for
                                        ' the target web.
                                        If sourceWeb.Version.jkm <= 1 Then
                                            Src_obj = sourceWeb.SiteConnection.LegacyCollector.ConnectWeb(linkUrl, Nothing, False)
                                        Else
                                            Src_obj = sourceWeb.SiteConnection.ModernCollector.ConnectWeb(linkUrl, Nothing)
                                        End If

                                        If Not Src_obj Is Nothing Then

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbp(), Src_obj.SiteUrl)
                                            ' If the link resolves to the source web itself, it is
                                            ' replaced by the target web's URL. Otherwise it
                                            ' points at another web, and the source-to-target
                                            ' prefix swap is tried instead.
                                            If String.Equals(Src_obj.SiteUrl, sourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                                propNode.InnerText = targetWeb.SiteUrl
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbp(), ResourceStrings.hbq(), propNode.InnerText)


                                            Else

                                                ' String.Replace matches case exactly, while the
                                                ' comparison above ignores case. A link whose prefix
                                                ' differs in case from ResolvedUrl passes through
                                                ' unchanged, and the connect call then runs against
                                                ' the unchanged URL.
                                                Dim temppath1 As String = linkUrl.Replace(sourceWeb.ResolvedUrl, targetWeb.ResolvedUrl)

                                                Dim Dest_obj As SharePointWeb

                                                If targetWeb.Version.jkm <= 1 Then
                                                    Dest_obj = targetWeb.SiteConnection.LegacyCollector.ConnectWeb(temppath1, Nothing, False)
                                                Else
                                                    Dest_obj = targetWeb.SiteConnection.ModernCollector.ConnectWeb(temppath1, Nothing)
                                                End If

                                                ' If no web exists at the mapped URL on the target
                                                ' side, the property keeps its original text.
                                                If Not Dest_obj Is Nothing Then

                                                    propNode.InnerText = Dest_obj.SiteUrl
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbp(), ResourceStrings.hbr(), propNode.InnerText)
                                                End If

                                            End If

                                        End If

                                    ElseIf (isFolderLink = True Or isListLink = True) Then
                                        ' Folder and list links share one path. The link is
                                        ' resolved to a web and to the list that contains it, and
                                        ' then only the list's root URL portion is swapped.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.ªψ())

                                        Dim srcWeb As SharePointWeb = sourceWeb.SiteConnection.FetchSiteData(linkUrl, "", Nothing)
                                        Dim Src_folder As ListDefinition = srcWeb.FindListDefinition(linkUrl)
                                        If Not Src_folder Is Nothing Then
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.ªψ(), Src_folder.RootUrl)
                                            ' When the link's web is the source web, the
                                            ' destination list is looked up by title directly in
                                            ' targetWeb. Otherwise the web is first mapped to the
                                            ' target side and the list is looked up there.
                                            If String.Equals(srcWeb.SiteUrl, sourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then

                                                Dim Dest_folder As ListDefinition = targetWeb.GetSiteCollectionByName(Src_folder.ListTitle)

                                                If Dest_folder IsNot Nothing Then

                                                    ' Only the root URL segment is replaced, so any
                                                    ' folder or item path below it is kept. For example,
                                                    ' a link made of the source RootUrl followed by
                                                    ' "/Sub/Doc" becomes the destination RootUrl
                                                    ' followed by "/Sub/Doc".
                                                    propNode.InnerText = linkUrl.Replace(Src_folder.RootUrl, Dest_folder.RootUrl)

                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.ªψ(), ResourceStrings.hbq(), propNode.InnerText)
                                                End If

                                            Else

                                                Dim temppath1 As String = linkUrl.Replace(sourceWeb.ResolvedUrl, targetWeb.ResolvedUrl)
                                                Dim destWeb As SharePointWeb = targetWeb.SiteConnection.FetchSiteData(temppath1, "", Nothing)

                                                If destWeb IsNot Nothing Then
                                                    Dim Dest_true_folder As ListDefinition = destWeb.GetSiteCollectionByName(Src_folder.ListTitle)

                                                    If Dest_true_folder IsNot Nothing Then

                                                        propNode.InnerText = linkUrl.Replace(Src_folder.RootUrl, Dest_true_folder.RootUrl)

                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.ªψ(), ResourceStrings.hbr(), propNode.InnerText)
                                                    End If

                                                End If

                                            End If

                                        End If

                                    End If

                                End If

                            End If
                        Catch ex As Exception
                            ' The failing property's OuterXml is logged so the skipped node can be
                            ' identified. The loop then continues with the next child.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.ªω(), ex.Message, propNode.OuterXml)
                        End Try
                    Next
                End If


                ' Exactly one path element is chosen, tried in the order page, file, link. A page
                ' path wins even if the file flag is also set.
                If isPagePath = True OrElse isFilePath = True OrElse isLinkPath = True Then


                    Try

                        Dim path = String.Empty

                        If isPagePath = True AndAlso xmlDoc.DocumentElement.[Item](ResourceStrings.ªϊ()) IsNot Nothing AndAlso xmlDoc.DocumentElement.[Item](ResourceStrings.ªϊ()).InnerText IsNot Nothing Then
                            path = xmlDoc.DocumentElement.[Item](ResourceStrings.ªϊ()).InnerText
                        ElseIf isFilePath = True AndAlso xmlDoc.DocumentElement.[Item](ResourceStrings.ªϋ()) IsNot Nothing AndAlso xmlDoc.DocumentElement.[Item](ResourceStrings.ªϋ()).InnerText IsNot Nothing AndAlso xmlDoc.DocumentElement.[Item](ResourceStrings.ªό()) IsNot Nothing AndAlso xmlDoc.DocumentElement.[Item](ResourceStrings.ªό()).InnerText IsNot Nothing AndAlso String.Equals(xmlDoc.DocumentElement.[Item](ResourceStrings.ªό()).InnerText, ResourceStrings.eof(), StringComparison.InvariantCultureIgnoreCase) Then
                            path = xmlDoc.DocumentElement.[Item](ResourceStrings.ªϋ()).InnerText
                        ElseIf isLinkPath = True AndAlso xmlDoc.DocumentElement.[Item](ResourceStrings.ªύ()) IsNot Nothing AndAlso xmlDoc.DocumentElement.[Item](ResourceStrings.ªύ()).InnerText IsNot Nothing Then
                            path = xmlDoc.DocumentElement.[Item](ResourceStrings.ªύ()).InnerText
                        End If

                        If Not String.IsNullOrEmpty(path) Then

                            Dim authorityUri = New Uri(SharePointConnection.SafeUnescapeUrl(sourceWeb.SiteUrl))
                            Dim authority As String = authorityUri.GetLeftPart(UriPartial.Authority)

                            If ((path.StartsWith(ResourceStrings.Ψ()))) Then
                                path = authority & path
                            End If

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbo(), path)

                            ' The path is resolved the same way as folder links. The outcome
                            ' depends on whether a containing list is found: if so, the list root
                            ' is swapped; if not, the web URL is swapped.
                            Dim srcWeb As SharePointWeb = sourceWeb.SiteConnection.FetchSiteData(path, "", Nothing)
                            Dim Src_folder As ListDefinition = srcWeb.FindListDefinition(path)

                            ' In the list-found branch only page and file paths are written back.
                            ' A link path reaches a rewrite only through the no-list branch below.
                            If (Src_folder IsNot Nothing) Then


                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbs(), Src_folder.RootUrl)
                                If String.Equals(srcWeb.SiteUrl, sourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase) Then

                                    Dim Dest_folder As ListDefinition = targetWeb.GetSiteCollectionByName(Src_folder.ListTitle)

                                    If Dest_folder IsNot Nothing Then

                                        If isPagePath Then
                                            xmlDoc.DocumentElement.[Item](ResourceStrings.ªϊ()).InnerText = path.Replace(Src_folder.RootUrl, Dest_folder.RootUrl)

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbt(), xmlDoc.DocumentElement.[Item](ResourceStrings.ªϊ()).InnerText)
                                        ElseIf isFilePath Then
                                            xmlDoc.DocumentElement.[Item](ResourceStrings.ªϋ()).InnerText = path.Replace(Src_folder.RootUrl, Dest_folder.RootUrl)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbu(), xmlDoc.DocumentElement.[Item](ResourceStrings.ªϋ()).InnerText)
                                        End If
                                    End If


                                Else

                                    ' The source-to-target prefix swap locates the corresponding
                                    ' web on the target side. The list inside it is then found by
                                    ' the source list's title.
                                    Dim temppath As String = path.Replace(sourceWeb.ResolvedUrl, targetWeb.ResolvedUrl)
                                    Dim destWeb As SharePointWeb = targetWeb.SiteConnection.FetchSiteData(temppath, "", Nothing)


                                    If destWeb IsNot Nothing Then
                                        Dim Dest_true_folder As ListDefinition = destWeb.GetSiteCollectionByName(Src_folder.ListTitle)

                                        If Dest_true_folder IsNot Nothing Then


                                            If isPagePath Then
                                                xmlDoc.DocumentElement.[Item](ResourceStrings.ªϊ()).InnerText = path.Replace(Src_folder.RootUrl, Dest_true_folder.RootUrl)
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbt(), xmlDoc.DocumentElement.[Item](ResourceStrings.ªϊ()).InnerText)
                                            ElseIf isFilePath Then
                                                xmlDoc.DocumentElement.[Item](ResourceStrings.ªϋ()).InnerText = path.Replace(Src_folder.RootUrl, Dest_true_folder.RootUrl)
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbu(), xmlDoc.DocumentElement.[Item](ResourceStrings.ªϋ()).InnerText)
                                            End If
                                        End If
                                    End If


                                End If

                            Else

                                ' With no containing list, the whole site URL prefix is swapped.
                                ' This happens directly when the path belongs to the source web,
                                ' or through the web found at the mapped URL otherwise.
                                If (String.Equals(srcWeb.SiteUrl, sourceWeb.SiteUrl, StringComparison.InvariantCultureIgnoreCase)) Then

                                    If isPagePath Then
                                        xmlDoc.DocumentElement.[Item](ResourceStrings.ªϊ()).InnerText = path.Replace(sourceWeb.SiteUrl, targetWeb.SiteUrl)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbt(), xmlDoc.DocumentElement.[Item](ResourceStrings.ªϊ()).InnerText)
                                    ElseIf isFilePath Then
                                        xmlDoc.DocumentElement.[Item](ResourceStrings.ªϋ()).InnerText = path.Replace(sourceWeb.SiteUrl, targetWeb.SiteUrl)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbu(), xmlDoc.DocumentElement.[Item](ResourceStrings.ªϋ()).InnerText)
                                    ElseIf isLinkPath Then
                                        xmlDoc.DocumentElement.[Item](ResourceStrings.ªύ()).InnerText = path.Replace(sourceWeb.SiteUrl, targetWeb.SiteUrl)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbv(), xmlDoc.DocumentElement.[Item](ResourceStrings.ªύ()).InnerText)
                                    End If

                                Else


                                    ' In this branch the replacement uses the resolved webs'
                                    ' SiteUrl values rather than ResolvedUrl. Only the part that
                                    ' matches srcWeb.SiteUrl exactly changes.
                                    Dim temppath As String = path.Replace(sourceWeb.ResolvedUrl, targetWeb.ResolvedUrl)
                                    Dim destWeb As SharePointWeb = targetWeb.SiteConnection.FetchSiteData(temppath, "", Nothing)


                                    If destWeb IsNot Nothing Then

                                        If isPagePath Then
                                            xmlDoc.DocumentElement.[Item](ResourceStrings.ªϊ()).InnerText = path.Replace(srcWeb.SiteUrl, destWeb.SiteUrl)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbt(), xmlDoc.DocumentElement.[Item](ResourceStrings.ªϊ()).InnerText)
                                        ElseIf isFilePath Then
                                            xmlDoc.DocumentElement.[Item](ResourceStrings.ªϋ()).InnerText = path.Replace(srcWeb.SiteUrl, destWeb.SiteUrl)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbu(), xmlDoc.DocumentElement.[Item](ResourceStrings.ªϋ()).InnerText)
                                        ElseIf isLinkPath Then
                                            xmlDoc.DocumentElement.[Item](ResourceStrings.ªύ()).InnerText = path.Replace(srcWeb.SiteUrl, destWeb.SiteUrl)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.hbv(), xmlDoc.DocumentElement.[Item](ResourceStrings.ªύ()).InnerText)
                                        End If

                                    End If

                                End If


                            End If

                        End If

                    Catch ex As Exception
                        ' A failure anywhere in the path rewrite is logged with the whole document
                        ' and swallowed. Property changes already made stay in xmlDoc.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.ªώ(), ex.Message, xmlDoc.OuterXml)
                    End Try

                End If

                ' The target list's identifiers are written back only when a target list was
                ' resolved. Property-based documents get five values through
                ' SetNodeTextByAttribute; the others get values written straight into root child
                ' elements.
                If Not targetList Is Nothing Then
                    If Not propertyNodes Is Nothing AndAlso propertyNodes.Count > 0 Then


                        ' The list id is written twice: once bare, and once between
                        ' ResourceStrings.ªЁ() and ResourceStrings.fes(). Both copies are
                        ' uppercased, and so are the view and web ids below.
                        SetNodeTextByAttribute(propertyNodes, ResourceStrings.ªζ(), targetList.ListId.ToString.ToUpper())
                        SetNodeTextByAttribute(propertyNodes, ResourceStrings.ggc(), ResourceStrings.ªЁ() & targetList.ListId.ToString.ToUpper() & ResourceStrings.fes())


                        SetNodeTextByAttribute(propertyNodes, ResourceStrings.ªЂ(), targetList.RelativeFolderPath)
                        ' Views.jlc is used as it stands. Its Id supplies the view reference, and
                        ' the web id comes from the list's context.
                        SetNodeTextByAttribute(propertyNodes, ResourceStrings.ªЃ(), targetList.Views.jlc.Id.ToString.ToUpper())
                        SetNodeTextByAttribute(propertyNodes, ResourceStrings.ªЄ(), targetList.Context.WebId.ToString.ToUpper())


                    Else

                        ' In the element-based layout the wrapped id is not uppercased, unlike the
                        ' property-based layout above.
                        xmlDoc.DocumentElement.[Item](ResourceStrings.ªζ()).InnerText = ResourceStrings.ªЁ() & targetList.ListId.ToString & ResourceStrings.fes()

                        Try

                            ' Unlike the root element's own child lookup on the next lines, this
                            ' count checks for the tag anywhere in the document. Errors in this
                            ' block are logged separately so the rest of the result is still
                            ' produced.
                            Dim nameNodes As XmlNodeList = xmlDoc.GetElementsByTagName(ResourceStrings.ggc())
                            If (nameNodes.Count > 0) Then
                                xmlDoc.DocumentElement.[Item](ResourceStrings.ggc()).InnerText = targetList.ListId.ToString
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.ªІ(), ResourceStrings.hbz())
                            End If

                            xmlDoc.DocumentElement.[Item](ResourceStrings.ªЅ()).InnerText = targetList.RelativeFolderPath

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ResourceStrings.ªІ(), ex.Message, xmlDoc.OuterXml)

                        End Try


                    End If
                ElseIf sourceList IsNot Nothing AndAlso targetList Is Nothing Then
                    ' A source list that has no same-titled counterpart in the target is the only
                    ' case that fails the call. The document is still serialized into resultXml.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), (ResourceStrings.ªЇ() & sourceList.ListTitle & ResourceStrings.ªЈ()))
                    success = False
                End If

                resultXml = xmlDoc.OuterXml

            Catch ex As System.Exception
                ' contextInfo is appended to the message so the caller can tell which definition
                ' failed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiy(), ex.Message & contextInfo)
            End Try

            Return success

        End Function


        ''' <summary>
        ''' Returns the text after the first ResourceStrings.Α() marker, skipping two characters
        ''' from the marker's start. For example, a marker at index 3 gives the substring starting
        ''' at index 5. A value with no marker comes back unchanged.
        ''' </summary>
        Public Shared Function StripPrefix(ByVal value As String) As String

            If value.IndexOf(ResourceStrings.Α()) >= 0 Then
                value = value.Substring(value.IndexOf(ResourceStrings.Α()) + 2)
            End If

            Return value
        End Function


        ''' <summary>
        ''' Counterpart of StripPrefix: it keeps everything before the first marker. For example, a
        ''' marker at index 3 gives the first three characters. A value with no marker comes back
        ''' whole, so ResolveDisplayName sees the same text from both helpers.
        ''' </summary>
        Public Shared Function GetBeforeMarker(ByVal value As String) As String

            If value.IndexOf(ResourceStrings.Α()) >= 0 Then
                value = value.Substring(0, value.IndexOf(ResourceStrings.Α()))
            End If

            Return value
        End Function




        ''' <summary>
        ''' The value is stripped and trimmed, so a blank or marker-only input yields String.Empty.
        ''' </summary>
        Public Shared Function EscapeRpcValue(ByVal value As String) As String

            Dim escaped As String = StripPrefix(value).Trim()

            If Not String.IsNullOrEmpty(escaped) Then


                ' Escaping is applied only when the ResourceStrings.env() string occurs. Any other
                ' value is returned as stripped and trimmed.
                If escaped.IndexOf(ResourceStrings.env()) >= 0 Then

                    ' The escaped value starts with the marker, has the two Replace substitutions
                    ' applied in this order, and ends with ResourceStrings.gwr(). This is the same
                    ' per-value format JoinRpcValues builds for each entry.
                    escaped = ResourceStrings.Α() & escaped.Replace(ResourceStrings.gwp(), ResourceStrings.env()).Replace(ResourceStrings.Α(), ResourceStrings.gwq()) & ResourceStrings.gwr()

                End If


                Return escaped
            End If

            Return String.Empty
        End Function

        ''' <summary>
        ''' Splits a multi-value string with RpcText.SplitRpcMultiValueString and rebuilds it in the
        ''' escaped form used by EscapeRpcValue, with a single leading marker.
        ''' </summary>
        Public Shared Function JoinRpcValues(ByVal value As String) As String

            Try
                Dim values() As String = Pelvera.Windows.Application.Text.RpcText.SplitRpcMultiValueString(value)
                Dim joined As String = String.Empty


                ' Only the odd-indexed entries are kept. For example, four split values give
                ' entries 1 and 3, so the even entries are dropped.
                For index As Integer = 1 To values.Length - 1 Step 2
                    joined &= values(index).Replace(ResourceStrings.gwp(), ResourceStrings.env()).Replace(ResourceStrings.Α(), ResourceStrings.gwq()) & ResourceStrings.gwr()
                Next


                ' If every kept entry was empty, the result is String.Empty rather than a bare
                ' marker.
                If joined.Trim() <> String.Empty Then
                    Return (ResourceStrings.Α & joined)
                End If

                Return String.Empty

            Catch ex As System.Exception
                ' Exceptions are logged with a different ResourceStrings source key than
                ' TryRewriteXml uses.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.gws(), ex.Message)
            End Try

        End Function


        ''' <summary>
        ''' The text before the marker is treated as an account key and the text after it as the
        ''' fallback display name.
        ''' </summary>
        Public Function ResolveDisplayName(ByVal value As String) As String

            Dim accountKey As String = String.Empty
            Dim displayName As String = String.Empty

            accountKey = GetBeforeMarker(value)
            displayName = StripPrefix(value)

            ' A lookup through ListContext.Context.LookupAccountName replaces the fallback only
            ' when it returns non-empty text.
            If accountKey.Trim() <> String.Empty Then
                Dim resolved As String = ListContext.Context.LookupAccountName(accountKey)

                If Not resolved Is Nothing AndAlso resolved <> String.Empty Then
                    displayName = resolved
                End If
            End If


            Return displayName


        End Function

        ''' <summary>
        ''' Splits on the marker, dropping empty pieces, and collects one name per numeric piece,
        ''' each followed by ResourceStrings.env().
        ''' </summary>
        Public Function ResolveIndexedNames(ByVal value As String) As String

            Dim path As String = value

            Dim parts() As String = path.Split(New String() {ResourceStrings.Α()}, StringSplitOptions.RemoveEmptyEntries)
            Dim names As String = String.Empty
            Dim userId As Integer
            Dim resolvedName As String
            Dim index As Integer = 0

            For Each part As String In parts

                ' Non-numeric pieces are skipped, but they still advance index so that parts(index
                ' + 1) stays aligned with the array.
                If Int32.TryParse(part, userId) Then

                    resolvedName = ListContext.Context.LookupAccountName(CStr(userId))

                    If resolvedName IsNot Nothing AndAlso resolvedName <> String.Empty Then
                        names += resolvedName & ResourceStrings.env()
                    Else
                        ' If the lookup finds no name, the next piece is used instead. For
                        ' example, parts "7", "Ann" with no account for 7 add "Ann". A trailing
                        ' numeric piece with no follower adds nothing.
                        If index + 1 < parts.Length Then
                            resolvedName = parts(index + 1)
                            names += resolvedName & ResourceStrings.env()
                        End If
                    End If

                End If
                index += 1
            Next

            Return names

        End Function


        ''' <summary>
        ''' Parses the text after the last ResourceStrings.Ѕ() separator as a GUID. If there is no
        ''' separator, or the text does not parse, the result is Guid.Empty.
        ''' </summary>
        Public Shared Function ParseTrailingGuid(ByVal value As String) As Guid

            Dim position As Integer = value.LastIndexOf(ResourceStrings.Ѕ())
            Dim id As Guid = Guid.Empty

            Try
                If position >= 0 Then

                    id = New Guid(value.Substring(position + 1))

                End If

            Catch ex As Exception
                ' Assigning Nothing to a Guid structure gives Guid.Empty, matching the
                ' no-separator result.
                id = Nothing
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hix(), ex.Message)
            End Try

            Return id
        End Function


        ''' <summary>
        ''' guidText is filled as a ByRef output of field.QueryListItemValue, and itemValue receives
        ''' that call's return value. A blank key skips the query, so both outputs stay empty.
        ''' </summary>
        Public Shared Function ExtractGuidReference(ByVal field As FieldDefinition, ByVal value As String, ByRef itemValue As String) As Guid

            Dim key As String = String.Empty
            Dim guidText As String = String.Empty

            itemValue = String.Empty
            key = GetBeforeMarker(value)

            If Not String.IsNullOrEmpty(key.Trim()) Then

                itemValue = field.QueryListItemValue(key, guidText)

            End If

            ' An empty guidText means no reference was found, and the function returns Guid.Empty.
            If String.IsNullOrEmpty(guidText) Then
                Return Guid.Empty
            End If

            ' Unlike ParseTrailingGuid, the Guid constructor here is not guarded, so text that is
            ' not a GUID raises a FormatException to the caller.
            Dim gid As Guid = New Guid(guidText)
            Return gid

        End Function

    End Class

End Namespace
