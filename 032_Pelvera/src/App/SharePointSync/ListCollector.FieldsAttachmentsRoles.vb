' Queries SharePoint SOAP web services for list items, list fields, attachments, site roles, a
' group's permission, a view, activated features and a list title, and hands parsed records to a
' caller-supplied collector through OnCollect. Almost every method builds its own proxy the same
' way: URL from SharePointConnection.BuildServiceUrl for the needed management type, the class's
' Credentials, then _serviceContext.ApplySoapAuthentication, with disposal in a Finally block.
' Inside loops, a failure on one row is logged and skipped so the remaining rows are still
' collected. Several methods wrap SOAP faults in SharePointException and rethrow them, while other
' errors are only logged. GetListTitle instead keeps its proxy in _listsClient and its fetched
' list XML in _cachedElement after returning.
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.SiteDataManagement
Imports Pelvera.SharePoint.Remoting.PermissionManagement
Imports Pelvera.SharePoint.Remoting.WebManagement
Imports SiteManagement
Imports ResText = SharePointDefinition.ResourceStrings

Namespace App.SharePointSync
    Partial Public Class ListCollector

#Region "Internal Functions"

        ''' <summary>
        ''' This method is used to collect the List Items data
        ''' </summary>
        Friend Sub LoadListItems(ByVal res As IFieldCollector)

            ' Holds the raw XML text returned by the service; it is trimmed as a string before it
            ' is parsed.
            Dim sListItems As String = String.Empty
            Dim oSiteData As Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData = Nothing
            Try
                oSiteData = New SiteData()
                ' The service URL is derived from the list's site URL, so the same res.Url also
                ' drives authentication below.
                oSiteData.Url = SharePointConnection.BuildServiceUrl(res.Url, SharePointConnection.ManagementType.SiteData)
                oSiteData.Credentials = Me.Credentials
                Me._serviceContext.ApplySoapAuthentication(oSiteData, res.Url)

                ' GetListItems returns a string rather than a node, which is why the result is
                ' edited textually before loading it as XML.
                sListItems = oSiteData.GetListItems(res.ListGuid.ToString(), "", "", Convert.ToUInt32(1))

                ' Everything from the first occurrence of the cut marker onward is dropped and the
                ' closing XML is appended, so the document is well formed again. If the marker is
                ' absent, IndexOf gives -1, Remove throws, and the general handler logs it and
                ' nothing is collected.
                sListItems = String.Concat(sListItems.Remove(sListItems.IndexOf(ResText.ListItemsCutMarker())), ResText.ListItemsClosingXml())

                Dim lRes As New XmlDocument
                ' With no resolver, LoadXml does not fetch external DTDs or entities while parsing
                ' the service text.
                lRes.XmlResolver = Nothing
                lRes.LoadXml(sListItems)


                ' GetElementsByTagName searches the whole document at any depth.
                Dim X As XmlNodeList = lRes.GetElementsByTagName(ResText.ListItemsRowTag())
                ' Only the first matching element is used, and its children are treated as the
                ' rows. When there is no match, X(0) is Nothing and the next line fails into the
                ' general handler.
                Dim ListItemsResultElement As XmlElement = X(0)
                ' The child count is passed unchanged into every record as a total; with three
                ' rows, each of the three records carries 3.
                Dim cnt As Integer = ListItemsResultElement.ChildNodes.Count
                For Each row As XmlElement In ListItemsResultElement
                    Try
                        ' The first child of each row carries the document info whose type
                        ' attribute picks the item kind.
                        Dim Docinfo As XmlElement = row.ChildNodes(0)
                        ' IIf evaluates both kind strings and returns the matched kind only when
                        ' the type attribute equals DocInfoTypeMatch. A missing attribute throws,
                        ' and that row alone is logged and skipped.
                        res.OnCollect(New ListItemRecord(row.Attributes(ResText.ItemIdAttribute()).Value, row.Attributes(ResText.ItemNameAttribute()).Value, IIf(Docinfo.Attributes(ResText.DocInfoTypeAttribute()).Value = ResText.DocInfoTypeMatch(), ResText.MatchedItemKind(), ResText.OtherItemKind()), cnt))
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.LoadListItemsLog(), New Object() {ResText.LoadListItemsRowError(), ex.Message})
                    End Try
                Next
            Catch soapex As SoapException
                ' Only SOAP faults reach the caller, wrapped in SharePointException; the log entry
                ' keeps the fault detail text.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.LoadListItemsLog(), New Object() {soapex.Message, soapex.Detail.InnerText})
                Throw New SharePointException(ResText.LoadListItemsFailed(), soapex)
            Catch ex As Exception
                ' Other failures end here without rethrow, so the caller gets the same outcome as
                ' for a list that has no items.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.LoadListItemsLog(), ex.Message)
            Finally
                ' Runs on every path, including the rethrow above, so the proxy is always
                ' disposed.
                If Not oSiteData Is Nothing Then
                    oSiteData.Dispose()
                    oSiteData = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Reads the list schema through LoadList and reports each child of its fields element as a
        ''' FieldCollectResult, which also receives the whole list element for context.
        ''' </summary>
        Friend Sub CollectListFields(ByVal res As IFieldCollector)
            Dim listsService As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim listItems As XmlElement = Nothing
            Dim listItem As XmlElement = Nothing

            Try
                listItems = Me.LoadList(res.Url, res.ListGuid, "", False)
                ' A Nothing list skips collection silently, without any log entry.
                If listItems IsNot Nothing Then
                    ' The XmlElement indexer returns the first child element with this name, or
                    ' Nothing when there is none.
                    listItem = listItems(ResText.FieldsElementName())
                    If listItem IsNot Nothing Then
                        For Each Item As XmlElement In listItem.ChildNodes
                            Try
                                ' A failure while building or reporting one field is logged, and
                                ' the loop moves on to the next field.
                                res.OnCollect(New FieldCollectResult(Item, listItems))
                            Catch ex As Exception
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.CollectListFieldsLog(), ex.Message)
                            Finally
                                Item = Nothing
                            End Try
                        Next
                    End If
                End If
            Catch soapex As SoapException
                ' SOAP faults are logged with their detail text and rethrown wrapped; other errors
                ' below are only logged.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.CollectListFieldsLog(), soapex.Message, soapex.Detail.InnerText)
                Throw New SharePointException(ResText.CollectListFieldsFailed(), soapex)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.CollectListFieldsLog(), ex.Message)
            Finally
                If Not listItems Is Nothing Then
                    listItems = Nothing
                End If
                If Not listItem Is Nothing Then
                    listItem = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Walks the area tree depth first from parentGuid's sub-areas and returns the first area
        ''' whose WebUrl equals webUrl, ignoring case, or Guid.Empty when none matches. For example,
        ''' with root R holding A and B, and B holding C at the wanted URL: A is compared, searched
        ''' and yields Empty, then B is compared and searched, and C's Guid is returned.
        ''' </summary>
        Friend Function FindAreaIdByUrl(ByVal areaService As Pelvera.SharePoint.Remoting.AreaManagement.AreaService, ByVal parentGuid As Guid, ByVal webUrl As String) As Guid
            ' An empty URL means the parent itself is the wanted area, so no service call is made.
            If webUrl = String.Empty Then
                Return parentGuid
            End If

            Dim nGuid As Guid

            Try
                Dim subAreas As Guid() = areaService.GetSubAreas(parentGuid)
                For Each areaGuid As Guid In subAreas
                    ' A failure reading one sub-area is logged and its subtree is skipped, but its
                    ' siblings are still searched.
                    Try
                        Dim areaInfo As Pelvera.SharePoint.Remoting.AreaManagement.AreaData = areaService.GetAreaData(areaGuid)
                        ' The third argument True makes the comparison case-insensitive.
                        If String.Compare(webUrl, areaInfo.WebUrl, True) = 0 Then
                            Return areaGuid
                        Else
                            nGuid = FindAreaIdByUrl(areaService, areaGuid, webUrl)
                            ' Guid.Empty from the recursive call means that subtree held no match,
                            ' so the loop continues with the next sibling.
                            If Not nGuid.Equals(Guid.Empty) Then
                                Return nGuid
                            End If
                        End If
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.FindAreaLog(), New Object() {ResText.FindAreaSubAreaError(), ex.Message})
                    End Try
                Next
            Catch ex As Exception
                ' A failure listing sub-areas is logged and reported to the caller as not found.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.FindAreaLog(), ex.Message)
            End Try

            Return Guid.Empty
        End Function

        Friend Function AttachmentExists(ByVal url As String, ByVal listName As String, ByVal itemId As Integer, ByVal fileName As String) As Boolean
            Dim xmlResults As XmlElement = Nothing
            Dim listsService As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Try
                listsService = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                listsService.Url = SharePointConnection.BuildServiceUrl(url, SharePointConnection.ManagementType.List)
                listsService.Credentials = Credentials
                Me._serviceContext.ApplySoapAuthentication(listsService, url)

                ' A non-positive item id skips the service call, so xmlResults stays Nothing and
                ' the method returns False.
                If itemId > 0 Then
                    xmlResults = DirectCast(listsService.GetAttachmentCollection(listName, itemId), XmlElement)
                End If
            Catch soapex As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.AttachmentExistsLog(), soapex.Message)
                ' The wrapped exception carries only the fault's detail text as its message.
                Throw New SharePointException(soapex.Detail.InnerText)
            Finally
                If Not (listsService Is Nothing) Then
                    listsService.Dispose()
                    listsService = Nothing
                End If
            End Try

            ' The returned XML is read after the proxy is disposed, since the element does not
            ' depend on the proxy.
            If Not xmlResults Is Nothing Then
                For Each element As XmlNode In xmlResults.ChildNodes
                    Try
                        ' The file name is the text after the last separator; without a separator,
                        ' LastIndexOf gives -1 and +1 gives 0, so the whole text is compared. For
                        ' a separator "/", "x/5/Report.PDF" yields "Report.PDF", which matches
                        ' "report.pdf" because case is ignored.
                        If String.Equals(element.InnerText.Substring(element.InnerText.LastIndexOf(ResText.PathSeparator()) + 1), fileName, StringComparison.InvariantCultureIgnoreCase) Then
                            Return True
                        End If
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.AttachmentExistsLog(), New Object() {ResText.AttachmentEntryError(), ex.Message})
                    End Try
                Next
            End If
            ' Reached when there are no entries or none match; SOAP faults throw instead of
            ' returning False.
            Return False
        End Function

        ''' <summary>
        ''' Fetches attachments the same way as AttachmentExists but identifies the list by
        ''' res.ListGuid, and reports every entry's full text as an AttachmentRecord.
        ''' </summary>
        Friend Sub CollectAttachments(ByVal res As IListItemContext)

            Dim xmlResults As XmlElement = Nothing
            Dim listsService As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing

            Try
                listsService = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                listsService.Url = SharePointConnection.BuildServiceUrl(res.Url, SharePointConnection.ManagementType.List)
                listsService.Credentials = Credentials
                Me._serviceContext.ApplySoapAuthentication(listsService, res.Url)

                ' Items with a non-positive id never query the service and report no attachments.
                If res.ListItemID > 0 Then
                    xmlResults = listsService.GetAttachmentCollection(res.ListGuid, res.ListItemID)
                End If
            Catch soapex As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.CollectAttachmentsLog(), soapex.Message)
                Throw New SharePointException(soapex.Detail.InnerText)
            Finally
                If Not (listsService Is Nothing) Then
                    listsService.Dispose()
                    listsService = Nothing
                End If
            End Try

            If Not xmlResults Is Nothing Then
                For Each element As XmlNode In xmlResults.ChildNodes
                    Try
                        ' Each entry is reported on its own, so one failing entry is logged and
                        ' the rest are still collected.
                        res.OnCollect(New AttachmentRecord(element.InnerText))
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.CollectAttachmentsLog(), New Object() {ResText.AttachmentEntryError(), ex.Message})
                    End Try
                Next
            End If
        End Sub

        ''' <summary>
        ''' Reports each role defined on the site as a RoleAssignmentInfo holding its id, name,
        ''' description and base permissions parsed as an unsigned value, with role type None and
        ''' empty rights.
        ''' </summary>
        Friend Sub CollectSiteRoles(ByVal uw As ICollectTarget)
            Dim ugService As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing

            Try
                ugService = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
                ugService.Url = SharePointConnection.BuildServiceUrl(uw.Url, SharePointConnection.ManagementType.UserGroup)
                ugService.Credentials = Credentials
                Me._serviceContext.ApplySoapAuthentication(ugService, uw.Url)

                Dim results As XmlNode = Nothing
                results = ugService.GetRolesAndPermissionsForSite()

                ' Enumerating an XmlNode walks its child nodes, so each child of the result is
                ' treated as one role.
                For Each group As XmlElement In results
                    ' There is no per-row Try here, so a failed numeric conversion ends the loop
                    ' and goes to the outer handler.
                    uw.OnCollect(New RoleAssignmentInfo(CLng(group.GetAttribute(ResText.IdAttribute())), group.GetAttribute(ResText.NameAttribute()), group.GetAttribute(ResText.DescriptionAttribute()), SPRoleType.None, CULng(group.GetAttribute(ResText.BasePermissionsAttribute())), SPRights.EmptyMask))
                Next
            Catch ex As Exception
                ' SOAP faults are included here and are logged without rethrow, so the caller sees
                ' only the roles reported before the failure.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.CollectRolesLog(), ex.Message)
            Finally
                If Not (ugService Is Nothing) Then
                    ugService.Dispose()
                    ugService = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Works in two phases. It first finds the web role whose name equals groupName, keyed by
        ''' its id. It then finds the permission entry for the same member name and copies its mask
        ''' into that role's Rights and BasePermission. Returns Nothing when either phase finds
        ''' nothing or fails.
        ''' </summary>
        Public Function GetPermissionForUser(ByVal url As String, ByVal groupName As String, ByVal reqInfo As SharePointWeb) As RoleAssignmentInfo
            ' Holds at most one entry, because the search exits at the first name match.
            Dim rolesWithIds As New Dictionary(Of String, RoleAssignmentInfo)
            Dim ugs As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
            Try
                ugs = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
                ugs.Url = SharePointConnection.BuildServiceUrl(url, SharePointConnection.ManagementType.UserGroup)
                ugs.Credentials = Credentials
                Me._serviceContext.ApplySoapAuthentication(DirectCast(ugs, SoapHttpClientProtocol), url)
                Dim ugs_roleCollectionFromWebNode As System.Xml.XmlNode = ugs.GetRoleCollectionFromWeb()

                ' The role elements sit under the first child of the returned node.
                Dim resultCollectionRoles As XmlNode = ugs_roleCollectionFromWebNode.FirstChild
                For Each group As XmlElement In resultCollectionRoles.ChildNodes
                    ' String.Equals with no comparison argument is ordinal and case-sensitive.
                    If String.Equals(groupName, group.GetAttribute(ResText.NameAttribute())) Then
                        rolesWithIds.Add(group.GetAttribute(ResText.IdAttribute()), New RoleAssignmentInfo(CLng(group.GetAttribute(ResText.IdAttribute())), group.GetAttribute(ResText.NameAttribute()), group.GetAttribute(ResText.DescriptionAttribute()), CInt(group.GetAttribute(ResText.RoleTypeAttribute())), SPBasePermission.EmptyMask, SPRights.EmptyMask))
                        Exit For
                    End If

                Next
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.CollectRolesLog(), ex.Message)
            Finally
                If Not (ugs Is Nothing) Then
                    ugs.Dispose()
                    ugs = Nothing
                End If
            End Try
            ' The permission proxy is created before the Try, so a constructor failure reaches the
            ' caller rather than the log.
            Dim permissionService As Permissions = New Permissions()
            Try
                Dim groupInfo As XmlNode
                Dim permissionCollection As System.Xml.XmlNode

                permissionService.Url = SharePointConnection.BuildServiceUrl(url, SharePointConnection.ManagementType.Permission)
                permissionService.Credentials = Credentials
                Me._serviceContext.ApplySoapAuthentication(DirectCast(permissionService, SoapHttpClientProtocol), url)

                ' Webs with unique permissions are read from reqInfo.FeatureXml; otherwise the
                ' permission collection is requested from the service.
                If reqInfo.HasUniquePermissions = True Then
                    Dim groupInfoXml As XmlDocument = reqInfo.FeatureXml
                    For Each group As XmlNode In groupInfoXml.GetElementsByTagName(ResText.PermissionElementTag())

                        Try
                            If String.Equals(group.Attributes(ResText.MemberNameAttribute()).Value, groupName) Then
                                ' The member id must equal the role id stored earlier: a role with
                                ' id 5 is stored under "5", and CStr(5) gives "5". A different id
                                ' makes Item throw, and the entry is logged and skipped.
                                Dim key As Long = CLng(group.Attributes(ResText.MemberIdAttribute()).Value)
                                Dim nMask As SPRights = CInt(group.Attributes(ResText.PermissionMaskAttribute()).Value)
                                ' The base permission is derived from the rights mask, so both
                                ' values describe the same entry.
                                Dim bperm As SPBasePermission = PermissionConverter.ToBasePermission(nMask)
                                Dim ui As RoleAssignmentInfo = rolesWithIds.Item(CStr(key))
                                ui.Rights = nMask
                                ui.BasePermission = bperm
                                Return ui
                            End If
                        Catch ex2 As Exception
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.FeaturePermissionLog(), New Object() {"", ex2.Message})

                        End Try
                    Next
                Else
                    ' The object name and type come from resources, so this branch doesn't use
                    ' reqInfo at all.
                    permissionCollection = permissionService.GetPermissionCollection(ResText.PermissionObjectName(), ResText.PermissionObjectType())

                    ' The permission entries sit under the first child of the returned collection.
                    groupInfo = permissionCollection.FirstChild
                    For Each group As XmlElement In groupInfo.ChildNodes
                        Try
                            If String.Equals(groupName, group.GetAttribute(ResText.MemberNameAttribute())) Then
                                Dim key As Long = CLng(group.GetAttribute(ResText.MemberIdAttribute()))
                                Dim nMask As SPRights = CInt(group.GetAttribute(ResText.PermissionMaskAttribute()))
                                Dim bperm As SPBasePermission = PermissionConverter.ToBasePermission(nMask)
                                ' Same lookup as the feature branch: a permission entry whose
                                ' member id has no stored role throws and is logged, and the
                                ' search moves on.
                                Dim ui As RoleAssignmentInfo = rolesWithIds.Item(CStr(key))
                                ui.Rights = nMask
                                ui.BasePermission = bperm
                                Return ui
                            End If
                        Catch ex2 As Exception
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.CollectRolesLog(), New Object() {"", ex2.Message})

                        End Try
                    Next
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.GetPermissionLog(), ex.Message)
            Finally
                If Not (permissionService Is Nothing) Then
                    permissionService.Dispose()
                    permissionService = Nothing
                End If

                ' Clearing only removes the dictionary's entries; a role already chosen for return
                ' is still returned.
                If Not (rolesWithIds Is Nothing) Then
                    rolesWithIds.Clear()
                    rolesWithIds = Nothing
                End If

            End Try
            ' Reached when no permission entry matched, or after any logged failure.
            Return Nothing
        End Function

        ''' <summary>
        ''' Fetches one view's definition XML for the given web and view ids. A SOAP fault is logged
        ''' with its location and rethrown wrapped; any other error is logged and the method returns
        ''' Nothing.
        ''' </summary>
        Friend Function GetView(ByVal site As String, ByVal webGuid As Guid, ByVal viewId As Guid) As Object
            Dim viewsService As Pelvera.SharePoint.Remoting.ViewManagement.Views
            Dim view As XmlElement

            Try
                viewsService = New Pelvera.SharePoint.Remoting.ViewManagement.Views()
                viewsService.Url = SharePointConnection.BuildServiceUrl(site, SharePointConnection.ManagementType.View)
                viewsService.Credentials = Credentials
                Me._serviceContext.ApplySoapAuthentication(viewsService, site)
                view = DirectCast(viewsService.GetView(webGuid.ToString(), viewId.ToString()), XmlElement)

            Catch soapex As SoapException
                ' The site and both ids are logged, so the failing view can be identified.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.GetViewLog(), soapex.Message, soapex.Detail.InnerText, site, webGuid, viewId)
                Throw New SharePointException(ResText.GetViewFailed(), soapex)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.GetViewLog(), ex.Message, site, webGuid, viewId)
            Finally
                ' Guards the case where construction itself failed and the proxy was never
                ' assigned.
                If Not (viewsService Is Nothing) Then
                    viewsService.Dispose()
                    viewsService = Nothing
                End If
            End Try
            Return view
        End Function

        ''' <summary>
        ''' Reports whether featureId occurs anywhere in the string returned by
        ''' GetActivatedFeatures, as a case-sensitive substring. Any failure during the call is
        ''' logged and treated as not activated.
        ''' </summary>
        Friend Function IsFeatureActivated(ByVal url As String, ByVal featureId As String) As Boolean
            Dim isactive As Boolean = False
            Dim websService As Webs
            Dim sstr As String

            ' Proxy setup runs before the Try, so errors here reach the caller instead of being
            ' logged.
            websService = New Webs()
            websService.Url = SharePointConnection.BuildServiceUrl(url, SharePointConnection.ManagementType.Web)
            websService.Credentials = Credentials
            Me._serviceContext.ApplySoapAuthentication(websService, url)
            Try
                sstr = websService.GetActivatedFeatures()
                If (sstr.Contains(featureId)) Then
                    isactive = True
                End If
            Catch soapex As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.FeatureSoapLog(), soapex.Detail.InnerText)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.FeatureLog(), ex.Message)
            Finally
                If Not (websService Is Nothing) Then
                    websService.Dispose()
                    websService = Nothing
                End If
            End Try
            Return isactive

        End Function

        ''' <summary>
        ''' Replaces the class-level _listsClient with a new proxy, disposing the previous one, and
        ''' keeps it after returning. The fetched list element stays in _cachedElement for other
        ''' members; the Title attribute is returned, or an empty string on failure.
        ''' </summary>
        Friend Function GetListTitle(ByVal url As String, ByVal listGuid As String) As String
            Dim title As String = String.Empty
            If Not (_listsClient Is Nothing) Then
                _listsClient.Dispose()
            End If
            _listsClient = New Pelvera.SharePoint.Remoting.ListManagement.Lists()

            _listsClient.Url = SharePointConnection.BuildServiceUrl(url, SharePointConnection.ManagementType.List)
            _listsClient.Credentials = Credentials
            Me._serviceContext.ApplySoapAuthentication(_listsClient, url)
            Try
                ' If GetList throws, the assignment doesn't happen and _cachedElement keeps its
                ' earlier value.
                _cachedElement = DirectCast(_listsClient.GetList(listGuid.ToString()), XmlElement)
                If Not _cachedElement Is Nothing Then
                    title = _cachedElement.Attributes(ResText.TitleAttribute()).Value
                End If
            Catch soapex As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.GetListTitleLog(), soapex.Message, soapex.Detail.InnerText, listGuid.ToString, ResText.GetListTitleSoapContext())
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.GetListTitleLog(), New Object() {ex.Message, listGuid.ToString, ResText.GetListTitleContext()})

                ' The inner exception is logged as a separate entry, since the outer message alone
                ' may not show the cause.
                If Not (ex.InnerException Is Nothing) Then

                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.GetListTitleInnerLog(), New Object() {ex.InnerException.Message, listGuid.ToString, ResText.GetListTitleContext()})
                End If
            End Try
            Return title
        End Function

        ''' <summary>
        ''' Sets CachedElement to Nothing; any exception from the property is logged rather than
        ''' passed to the caller.
        ''' </summary>
        Friend Sub ClearCachedElement()
            Try
                If CachedElement IsNot Nothing Then
                    CachedElement = Nothing
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResText.LogSource(), ResText.ClearCacheLog(), ex.Message)
            End Try
        End Sub

#End Region


    End Class
End Namespace
