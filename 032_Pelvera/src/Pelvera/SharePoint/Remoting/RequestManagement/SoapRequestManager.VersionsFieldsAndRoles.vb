' Pulls version history, field definitions, attachments and role definitions for a list, item or
' site from SharePoint SOAP web services, and resolves an area by URL. Each collect method reads
' XML from a service and hands one result object per node to the request's OnCollect callback.
' Methods that build their own service proxy set its URL with HttpRequestManager.GetManagementUrl,
' copy Me.Credentials, and then pass it to _httpRequestManager.AssociateCredentialConfiguration. A
' failure on one node is logged and the loop goes on with the next node. SoapExceptions from field
' and attachment collection are rethrown as RemotingException, while most other failures are only
' logged.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.SiteDataManagement
Imports Pelvera.SharePoint.Remoting.UserGroupManagement
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.AreaManagement
Imports Pelvera.SharePoint.Remoting.PermissionManagement
Imports Pelvera.Windows.Application.Logging
Imports System.Xml
Imports System.Web.Services.Protocols

Namespace Pelvera.SharePoint.Remoting.RequestManagement
Partial Public Class SoapRequestManager

    ''' <summary>
    ''' Shared helper that applies the credential configuration to each proxy built in this class.
    ''' It must be assigned before CollectListItemVersions, CollectField, CollectAttachments or
    ''' CollectRoleDefinition runs, because each of them calls it without checking for Nothing.
    ''' </summary>
    Private _httpRequestManager As HttpRequestManager

#Region "Version Collection"

    ''' <summary>
    ''' Builds a "result" element per version from two field-value lookups, then reports each one
    ''' with its createdBy parsed into a user value. Everything before the outer Try is unguarded,
    ''' so a failed lookup or a short response reaches the caller as an exception.
    ''' </summary>
    Friend Sub CollectListItemVersions(ByVal request As IVersionCollectRequest)
        Dim liversions As XmlElement = Nothing

        Dim listService As New Lists()
        listService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.List)
        listService.Credentials = Me.Credentials
        Me._httpRequestManager.AssociateCredentialConfiguration(listService, request.Url)
        Dim fn_UIVersionString As XmlNode
        Dim fn_Editor As XmlNode
        Dim versionList As XmlNode
        Dim listItemCount As Int32

        ' The two responses are read by position, so child i of each must describe the same
        ' version. The Editor response sets the count, and the _UIVersionString response must have
        ' at least as many children.
        fn_Editor = Me.CollectListItemFieldValue(request.Url, request.ListGuid, request.ItemID, "Editor")
        fn_UIVersionString = Me.CollectListItemFieldValue(request.Url, request.ListGuid, request.ItemID, "_UIVersionString")
        Dim doc As New XmlDocument()
        liversions = DirectCast(doc.CreateNode(XmlNodeType.Element, "results", ""), XmlElement)
        versionList = doc.CreateNode(XmlNodeType.Element, "result", "")
        ' The four attributes sit once on a template element. Clone copies them, so every version
        ' gets its own attributes and setting one never changes another.
        Dim aURLAttr As XmlAttribute = DirectCast(doc.CreateNode(XmlNodeType.Attribute, "url", ""), XmlAttribute)
        Dim aCreatedByAttr As XmlAttribute = DirectCast(doc.CreateNode(XmlNodeType.Attribute, "createdBy", ""), XmlAttribute)
        Dim aCreatedAttr As XmlAttribute = DirectCast(doc.CreateNode(XmlNodeType.Attribute, "created", ""), XmlAttribute)
        Dim aVersion As XmlAttribute = DirectCast(doc.CreateNode(XmlNodeType.Attribute, "version", ""), XmlAttribute)
        versionList.Attributes.Append(aURLAttr)
        versionList.Attributes.Append(aCreatedByAttr)
        versionList.Attributes.Append(aCreatedAttr)
        versionList.Attributes.Append(aVersion)
        listItemCount = fn_Editor.ChildNodes.Count
        For listItemIndex As Integer = 0 To listItemCount - 1
            ' newVersion is typed Object, so the Attributes lookups below are late-bound and
            ' resolved at run time.
            Dim newVersion As Object = versionList.Clone()
            newVersion.Attributes("url").Value = String.Empty
            ' createdBy and version come from the _UIVersionString response's children, while
            ' created comes from the Modified attribute of the Editor response's children.
            newVersion.Attributes("createdBy").Value = fn_UIVersionString.ChildNodes(listItemIndex).Attributes("Editor").Value
            newVersion.Attributes("created").Value = fn_Editor.ChildNodes(listItemIndex).Attributes("Modified").Value
            newVersion.Attributes("version").Value = fn_UIVersionString.ChildNodes(listItemIndex).Attributes("_UIVersionString").Value
            liversions.AppendChild(CType(newVersion, XmlNode))
        Next
        ' Marks the first result by prefixing its version, so "3.0" becomes "@3.0". With no
        ' versions, nothing is marked.
        If liversions.ChildNodes.Count > 0 Then
            liversions.ChildNodes(0).Attributes("version").Value = "@" & liversions.ChildNodes(0).Attributes("version").Value
        End If
        Try
            If (liversions IsNot Nothing) Then
                Dim versionEnumerator As IEnumerator
                ' GetElementsByTagName matches "result" at any depth, but here every match is a
                ' direct child built by the loop above, in the same order.
                Dim versionNodes As XmlNodeList = liversions.GetElementsByTagName("result")
                ' One Hashtable instance is passed to every VersionRequestResult for this item, so
                ' all of them share it.
                Dim uniqueVersionList As Hashtable = New Hashtable

                Try
                    versionEnumerator = versionNodes.GetEnumerator()
                    While versionEnumerator.MoveNext()
                        Dim versionNode As XmlElement = CType(versionEnumerator.Current(), XmlElement)
                        Dim createdByOld As String = String.Empty
                        Try

                            If (versionNode.HasAttribute("createdBy")) Then
                                createdByOld = versionNode.Attributes("createdBy").Value
                                ' createdBy is rewritten in place before OnCollect, so the
                                ' callback sees only the parsed value and never the raw one.
                                versionNode.Attributes("createdBy").Value = SPUtility.ParseUserValueFromListItemVersionResult(createdByOld)
                            End If
                            request.OnCollect(New VersionRequestResult(versionNode, uniqueVersionList))

                        Catch ex As Exception
                            createdByOld = String.Empty
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemVersions", "onCollect", createdByOld, ex.Message)
                        End Try
                    End While
                Finally
                    ' If GetEnumerator threw, versionEnumerator is still Nothing, TypeOf returns
                    ' False, and Dispose is skipped.
                    If TypeOf versionEnumerator Is IDisposable Then
                        CType(versionEnumerator, IDisposable).Dispose()
                    End If
                End Try
            End If
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemVersions", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the elementAttribute value of every descendant element named elementName, in
    ''' document order. Elements without the attribute are left out, and an empty list comes back
    ''' when none match.
    ''' </summary>
    Private Function GetVersionList(ByVal versions As XmlElement, ByVal elementName As String, ByVal elementAttribute As String) As List(Of String)

        Dim versionNodes As XmlNodeList = versions.GetElementsByTagName(elementName)
        Dim singleVersionNode As XmlElement
        Dim selectedVersions As New List(Of String)()

        For Each singleVersionNode In versionNodes
            Try
                If (singleVersionNode.HasAttribute(elementAttribute)) Then
                    selectedVersions.Add(singleVersionNode.Attributes(elementAttribute).Value)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetVersionList", ex.Message)
            End Try
        Next
        Return selectedVersions
    End Function

    ''' <summary>
    ''' Reads the _UIVersionString history and reports one Result element per Version node. The walk
    ''' runs from the last node down to index 1, so node 0 is never reported. A failed lookup leaves
    ''' liversions as Nothing, and nothing is collected.
    ''' </summary>
    Friend Sub CollectVersionForFolder(ByVal request As IVersionCollectRequest)
        Dim liversions As XmlElement = Nothing
        Dim doc As New XmlDocument
        Try
            liversions = Me.CollectListItemFieldValue(request.Url, request.ListGuid, request.ItemID, "_UIVersionString")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectVersionForFolder", ex.Message)
        End Try
        Try
            If (liversions IsNot Nothing) Then
                Dim versions As XmlNodeList
                Dim vti_timelastmodified As DateTime = DateTime.Now
                Dim vti_sourcecontrolversion As String = String.Empty
                Dim i As Int32
                Dim versionData As Hashtable
                ' With one child node or none, nothing is reported. With four Version nodes, i
                ' takes 3, 2 and 1, which gives three results.
                If (liversions.ChildNodes.Count > 1) Then

                    versions = liversions.GetElementsByTagName("Version")
                    doc.LoadXml("<?xml version='1.0' encoding='utf-8' ?><Results/>")
                    Dim resultsElement As XmlElement = doc.CreateElement("Results")
                    Dim resultElement As XmlElement = doc.CreateElement("Result")

                    For i = versions.Count - 1 To 1 Step -1

                        Dim tp As XmlElement = Nothing
                        Try
                            tp = CType(versions.Item(i), XmlElement)
                            If (tp IsNot Nothing) Then
                                ' GetDateObject runs before versionData is built. If it throws for
                                ' a Modified value, that version is logged and skipped.
                                vti_timelastmodified = SPUtility.GetDateObject(tp.Attributes("Modified").Value)
                                ' IIf evaluates both arguments. A missing _UIVersionString
                                ' attribute therefore throws here, and that version is logged and
                                ' skipped.
                                vti_sourcecontrolversion = CType(IIf(Not tp.Attributes("_UIVersionString").Value Is DBNull.Value, tp.Attributes("_UIVersionString").Value, ""), String)
                                versionData = New Hashtable
                                versionData.Add("vti_timelastmodified", tp.Attributes("Modified").Value)
                                versionData.Add("vti_sourcecontrolversion", vti_sourcecontrolversion)
                                ' Setting InnerXml replaces the previous Result, so FirstChild is
                                ' a new element each time, and the one handed out earlier is
                                ' detached. A value that does not form valid markup makes InnerXml
                                ' throw, and that version is skipped.
                                resultsElement.InnerXml = String.Format("<Result version=""{0}"" url="""" created=""{1}"" createdBy="""" />", vti_sourcecontrolversion, tp.Attributes("Modified").Value)

                                request.OnCollect(New VersionRequestResult(DirectCast(resultsElement.FirstChild, XmlElement), versionData))
                            End If
                        Catch ex As Exception

                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectVersionForFolder", ex.Message)
                            vti_timelastmodified = DateTime.UtcNow
                        Finally
                            tp = Nothing
                        End Try
                    Next
                End If
            End If

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectVersionForFolder", ex.Message)
        Finally
            doc = Nothing
        End Try
    End Sub

#End Region

#Region "Field Collection"

    ''' <summary>
    ''' Asks SiteData.GetListItems for at most one row and keeps only the rowset schema. Each child
    ''' of the first s:ElementType becomes a FieldRequestResult with its name, its rs:name, a type
    ''' of "DateTime" or "Text", and the total field count.
    ''' </summary>
    Friend Sub CollectField(ByVal request As IFieldCollectRequest)
        Dim fields As XmlNodeList
        Dim numberOfFields As Int32
        Dim elementType As XmlElement
        Dim xmlDoc As XmlDocument
        Dim ids As XmlElement
        Dim siteDataService As SiteData = Nothing
        Try
            siteDataService = New SiteData()
            siteDataService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.SiteData)
            siteDataService.Credentials = Me.Credentials

            Me._httpRequestManager.AssociateCredentialConfiguration(siteDataService, request.Url)
            Dim res As String = siteDataService.GetListItems(request.ListGuid.ToString(), "", "", Convert.ToUInt32(1))
            ' Cuts everything from "<rs:data" onward and closes the root again. So
            ' "<xml><s:Schema>…</s:Schema><rs:data>…</rs:data></xml>" becomes
            ' "<xml><s:Schema>…</s:Schema></xml>". Without "<rs:data", IndexOf gives -1, Remove
            ' throws, and the general Catch logs it with nothing collected.
            res = res.Remove(res.IndexOf("<rs:data")) & "</xml>"
            xmlDoc = New XmlDocument()
            xmlDoc.LoadXml(res)
            fields = xmlDoc.GetElementsByTagName("s:ElementType")
            ' If no s:ElementType exists, fields(0) is Nothing and the next line throws. The
            ' general Catch logs that, and no field is reported.
            elementType = DirectCast(fields(0), XmlElement)
            ' This counts every child node of the ElementType, and the same total is passed with
            ' each field.
            numberOfFields = elementType.ChildNodes.Count
            For Each elt As XmlElement In elementType
                Try
                    ids = DirectCast(elt.ChildNodes(0), XmlElement)
                    ' Only a first-child dt:type of exactly "datetime" maps to "DateTime", and any
                    ' other value maps to "Text". A missing attribute or child throws, and only
                    ' that field is logged and skipped.
                    request.OnCollect(New FieldRequestResult(elt.Attributes("name").Value, elt.Attributes("rs:name").Value, CType(IIf(ids.Attributes("dt:type").Value = "datetime", "DateTime", "Text"), String), numberOfFields))
                Catch ex As Exception

                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectField", "Inner loop", ex.Message)
                End Try
            Next
        Catch ex As SoapException
            ' SOAP faults are logged with the fault detail text when present and then rethrown.
            ' Other failures are only logged, so the caller may see a normal return with no
            ' callbacks.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectField", ex.Message, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message))
            Throw New RemotingException("CollectField failed:", ex)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectField", ex.Message)
        Finally
            If siteDataService IsNot Nothing Then
                siteDataService.Dispose()
                siteDataService = Nothing
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Reads the list schema through GetListXmlResult and reports one FieldRequestResultEx per
    ''' child of its Fields element, passing the whole list element each time. A missing result or
    ''' Fields element means nothing is reported.
    ''' </summary>
    Friend Sub CollectFieldEx(ByVal request As IFieldCollectRequest)
        Dim result As XmlElement = Nothing
        Dim listService As Lists = Nothing
        Dim fields As XmlElement = Nothing

        Try

            result = GetListXmlResult(request.Url, request.ListGuid, "", False)

            If result IsNot Nothing Then

                ' XmlElement's string indexer returns the first child element named "Fields", or
                ' Nothing if there is none.
                fields = result("Fields")
                If fields IsNot Nothing Then

                    For Each f As XmlElement In fields.ChildNodes
                        Try
                            request.OnCollect(New FieldRequestResultEx(f, result))
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectFieldEx", ex.Message)
                        Finally
                            f = Nothing
                        End Try
                    Next
                End If
            End If

        Catch ex As SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectFieldEx", ex.Message, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message))
            Throw New RemotingException("CollectFieldEx failed", ex)
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectFieldEx", ex.Message)
        Finally
            result = Nothing
            fields = Nothing
        End Try

    End Sub

#End Region

#Region "Area Collection"

    ''' <summary>
    ''' Searches depth-first below applyToAreaId for the first sub-area whose WebUrl equals
    ''' selectedAreaUrl, ignoring case, and returns Guid.Empty if none matches. Each child's own URL
    ''' is checked before its subtree, and a later sibling is tried only after the earlier sibling's
    ''' whole subtree misses. For example, with root → A → B where B matches, A fails the compare,
    ''' recursion into A finds B, and B is returned up.
    ''' </summary>
    Friend Function FetchArea(ByVal areaService As AreaService, ByVal applyToAreaId As Guid, ByVal selectedAreaUrl As String) As Guid
        If selectedAreaUrl = String.Empty Then
            ' An empty URL means the starting area itself is the answer. Recursive calls pass the
            ' same non-empty URL, so only the first call can return here.
            Return applyToAreaId
        End If
        Dim listSubAreas As Guid()
        Try

            listSubAreas = areaService.GetSubAreas(applyToAreaId)
            For Each area As Guid In listSubAreas
                Try

                    Dim subAreaData As AreaData = areaService.GetAreaData(area)
                    If String.Compare(selectedAreaUrl, subAreaData.WebUrl, True) = 0 Then
                        Return area
                    Else
                        Dim _guid As Guid = FetchArea(areaService, area, selectedAreaUrl)
                        ' A sub-search that found nothing returns Guid.Empty, and the loop then
                        ' moves on to the next sibling.
                        If (Not _guid.Equals(Guid.Empty)) Then
                            Return _guid
                        End If
                    End If
                Catch ex As Exception
                    ' A failure on one sub-area is logged, and the search goes on with its
                    ' siblings. A failure in GetSubAreas itself ends this level with Guid.Empty.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "FetchArea", "loop", ex.Message)
                End Try
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "FetchArea", ex.Message)
        End Try
        Return Guid.Empty
    End Function

#End Region

#Region "Attachment Collection"

    ''' <summary>
    ''' Reports the text of each child of the item's attachment collection as an
    ''' AttachmentRequestResult. The proxy is disposed before the loop because the XML is already in
    ''' memory.
    ''' </summary>
    Friend Sub CollectAttachments(ByVal request As IAttachmentCollectRequest)
        Dim listService As Lists = Nothing
        Dim attachmentCollection As XmlElement = Nothing
        Try
            listService = New Lists()
            listService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.List)
            listService.Credentials = Me.Credentials
            Me._httpRequestManager.AssociateCredentialConfiguration(listService, request.Url)
            ' An item ID of zero or less makes no service call, so attachmentCollection stays
            ' Nothing and nothing is reported.
            If request.ListItemID > 0 Then
                attachmentCollection = CType(listService.GetAttachmentCollection(request.ListGuid.ToString(), request.ListItemID), XmlElement)
            End If
        Catch ex As SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectAttachments", ex.Message)
            ' Only SOAP faults are caught here, and the new exception carries the fault detail
            ' text as its message. Other exceptions go straight to the caller after the Finally
            ' disposes the proxy.
            Throw New RemotingException(If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message))
        Finally
            If listService IsNot Nothing Then
                listService.Dispose()
                listService = Nothing
            End If
        End Try

        If attachmentCollection IsNot Nothing Then

            Dim enumartor As IEnumerator
            Dim attachment As XmlNode

            Try
                enumartor = attachmentCollection.ChildNodes.GetEnumerator()
                While enumartor.MoveNext()
                    attachment = CType(enumartor.Current(), XmlNode)
                    Try
                        request.OnCollect(New AttachmentRequestResult(attachment.InnerText))
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectAttachments", "Parsing attachments", ex.Message)
                    End Try
                End While
            Finally
                If TypeOf enumartor Is IDisposable Then
                    CType(enumartor, IDisposable).Dispose()
                End If
            End Try
        End If
    End Sub

#End Region

#Region "Role Definition Collection"

    ''' <summary>
    ''' Chooses the service calls by the request's SharePoint family. For 2007 and 2010, one call
    ''' returns roles with their base permissions. For 2003, roles come from the web first and are
    ''' then matched with the permission masks from a second service. Any other family reports
    ''' nothing.
    ''' </summary>
    Friend Sub CollectRoleDefinition(ByVal request As IRoleDefinitionCollectRequest)

        Dim userGroupService As UserGroupManagement.UserGroup = Nothing
        Dim roleList As XmlNode
        Try
            userGroupService = New UserGroupManagement.UserGroup()
            userGroupService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
            userGroupService.Credentials = Me.Credentials
            Me._httpRequestManager.AssociateCredentialConfiguration(userGroupService, request.Url)
            If request.Family = SPVersionFamily.SharePoint2007 OrElse request.Family = SPVersionFamily.SharePoint2010 Then


                Dim roles As XmlNode
                roles = Nothing

                roles = userGroupService.GetRolesAndPermissionsForSite()


                ' No per-role Try surrounds this loop. A role with a non-numeric ID or
                ' BasePermissions ends the loop, and the outer Catch logs the failure.
                For Each singleRole As XmlElement In roles
                    request.OnCollect(New RoleDefinitionRequestResult(CLng(singleRole.GetAttribute("ID")), singleRole.GetAttribute("Name"), singleRole.GetAttribute("Description"), SPRoleType.None, CType(CULng(singleRole.GetAttribute("BasePermissions")), SPBasePermission), SPRights.EmptyMask))
                Next


            ElseIf (request.Family = SPVersionFamily.SharePoint2003) Then

                ' Roles are keyed by their ID attribute string. A duplicate ID makes Add throw,
                ' the Catch below ends filling, and the roles added before it stay.
                Dim roleCollection As New Dictionary(Of String, RoleDefinitionRequestResult)

                Try
                    roleList = userGroupService.GetRoleCollectionFromWeb()
                    Dim parentNode As XmlNode = roleList.FirstChild
                    For Each aRole As XmlElement In parentNode.ChildNodes
                        roleCollection.Add(aRole.GetAttribute("ID"), New RoleDefinitionRequestResult(CLng(aRole.GetAttribute("ID")), aRole.GetAttribute("Name"), aRole.GetAttribute("Description"), CType(aRole.GetAttribute("Type"), SPRoleType), SPBasePermission.EmptyMask, SPRights.EmptyMask))
                    Next

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectRoleDefinition", ex.Message)
                End Try

                Dim permissionService As Permissions = New Permissions()
                Try

                    permissionService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.Permission)
                    permissionService.Credentials = Me.Credentials
                    Me._httpRequestManager.AssociateCredentialConfiguration(permissionService, request.Url)
                    ' The second phase runs even if the role fill failed. In that case every
                    ' lookup below misses and nothing is reported.
                    Dim rightList As XmlNode = permissionService.GetPermissionCollection(".", "web")
                    Dim parentNode As XmlNode = rightList.FirstChild
                    For Each aRole As XmlElement In parentNode.ChildNodes
                        Try
                            Dim memberId As Int64 = CLng(aRole.GetAttribute("MemberID"))
                            Dim maskValue As SPRights = CType(aRole.GetAttribute("Mask"), SPRights)
                            Dim permBase As SPBasePermission = SPUtility.ConvertRightsToBasePermission(maskValue)
                            ' memberId is converted to a String key, so MemberID 1073741825 looks
                            ' up "1073741825". An entry with no matching role throws
                            ' KeyNotFoundException and is skipped, so only roles that have a
                            ' permission entry are reported.
                            Dim aRoleDef As RoleDefinitionRequestResult = roleCollection(memberId)
                            aRoleDef.Rights = maskValue
                            aRoleDef.Permissions = permBase
                            request.OnCollect(aRoleDef)

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectRoleDefinition", "", ex.Message)

                        End Try
                    Next

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectRoleDefinition - GetRoleCollectionFromWeb", ex.Message)
                Finally
                    If permissionService IsNot Nothing Then
                        permissionService.Dispose()
                        permissionService = Nothing
                    End If
                    ' The dictionary is cleared only after every permission entry has been
                    ' reported. The callbacks received the result objects themselves, not the
                    ' dictionary.
                    If roleCollection IsNot Nothing Then
                        roleCollection.Clear()
                        roleCollection = Nothing
                    End If
                End Try

            End If

        Catch ex As Exception
            ' Failures in proxy setup or in the 2007/2010 path are logged and not rethrown, and
            ' the Finally still disposes the UserGroup proxy.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectRoleDefinition", ex.Message)
        Finally
            If userGroupService IsNot Nothing Then
                userGroupService.Dispose()
                userGroupService = Nothing
            End If
        End Try
    End Sub

#End Region

End Class

End Namespace
