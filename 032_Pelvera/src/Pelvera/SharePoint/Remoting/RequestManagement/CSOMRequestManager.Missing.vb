' CSOM request manager members that its callers use and that no CSOMRequestManager file holds:
' written from their callers, over the client object model.
Imports System.Collections.Specialized
Imports System.Text
Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class CSOMRequestManager

        ''' <summary>
        ''' Collects the items of a list folder (request.RelativeUrl, relative to the list root, to the
        ''' web or server-relative) and hands each to the request: as a ListItemRequestResult, or, with
        ''' withXmlResult, as a ListItemRequestResultEx holding an ows_ row (but to the object search of a
        ''' 2010 or later web). With includeFolders only the folders are reported (the folder pass, that
        ''' the tree follows with a files-only pass), without it only the files, with withXmlResult both;
        ''' with CollectFolderOnly the files go to OnIgnore.
        ''' </summary>
        Friend Sub CollectListItems(ByVal request As IListItemCollectRequest, ByVal includeFolders As Boolean, ByVal recursive As Boolean, ByVal withXmlResult As Boolean)
            Dim state As ListItemCollectState = ListItemCollectState.EndByComplete
            Try
                request.OnPrepareCollect()
                Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(request.Url)
                Dim list As List = context.Web.Lists.GetById(request.ListGuid)
                context.Load(list)
                context.Load(list.RootFolder)
                context.ExecuteQuery()

                Dim folderUrl As String = list.RootFolder.ServerRelativeUrl
                Dim relativeUrl As String = If(request.RelativeUrl, String.Empty).Trim()
                If relativeUrl.Length > 0 AndAlso relativeUrl <> "/" Then
                    Dim webRelative As String = Uri.UnescapeDataString(New Uri(request.Url).AbsolutePath).TrimEnd("/"c) & "/" & relativeUrl
                    If relativeUrl.StartsWith(folderUrl, StringComparison.OrdinalIgnoreCase) Then
                        folderUrl = relativeUrl
                    ElseIf Not relativeUrl.StartsWith("/") AndAlso webRelative.StartsWith(folderUrl, StringComparison.OrdinalIgnoreCase) Then
                        ' Relative to the web (the object search's list folder path, e.g. "Shared Documents/Reports").
                        folderUrl = webRelative
                    Else
                        folderUrl = folderUrl.TrimEnd("/"c) & "/" & relativeUrl.Trim("/"c)
                    End If
                End If

                Dim query As New CamlQuery()
                query.FolderServerRelativeUrl = folderUrl
                Dim viewXml As New StringBuilder(If(recursive, "<View Scope=""RecursiveAll"">", "<View>"))
                ' Only the query narrows the items: the client object model hands every field value of
                ' each item back, so the view fields need not be named.
                If request.ViewQuery IsNot Nothing Then
                    viewXml.Append("<Query>").Append(request.ViewQuery.Query).Append("</Query>")
                End If
                viewXml.Append("</View>")
                query.ViewXml = viewXml.ToString()

                Dim items As ListItemCollection = list.GetItems(query)
                context.Load(items)
                context.ExecuteQuery()

                Dim total As Integer = items.Count
                ' The object search (ISearchRequest) of a 2010 or later web reads the item result, not the row
                ' (SPWeb.ObjectSearchHandler.OnCollect).
                Dim xmlRows As Boolean = withXmlResult AndAlso Not (TypeOf request Is ISearchRequest AndAlso m_HttpRequestManager.VersionFamily > SPVersionFamily.SharePoint2007)
                Dim document As New XmlDocument()
                For Each item As ListItem In items
                    If m_HttpRequestManager.CancelRequested Then
                        state = ListItemCollectState.EndByCancel
                        Exit For
                    End If
                    Dim values As Dictionary(Of String, Object) = item.FieldValues
                    Dim isFolder As Boolean = item.FileSystemObjectType = FileSystemObjectType.Folder
                    ' The object search (the XML rows) tells a folder from a file itself.
                    If isFolder <> includeFolders AndAlso Not withXmlResult Then Continue For

                    Dim result As RequestResult
                    If xmlRows Then
                        Dim row As XmlElement = document.CreateElement("z", "row", "#RowsetSchema")
                        For Each pair As KeyValuePair(Of String, Object) In values
                            row.SetAttribute("ows_" & pair.Key, FieldText(pair.Value))
                        Next
                        row.SetAttribute("ows_FSObjType", CStr(item.Id) & ";#" & If(isFolder, "1", "0"))
                        ' FileRef as the web services give it, a lookup on the item id with no leading
                        ' "/" ("5;#sites/a/Doc.docx"): the row's readers put the "/" back themselves.
                        row.SetAttribute("ows_FileRef", CStr(item.Id) & ";#" & FieldText(ValueOf(values, "FileRef")).TrimStart("/"c))
                        result = New ListItemRequestResultEx(row)
                    Else
                        Dim texts As New Dictionary(Of String, String)
                        For Each pair As KeyValuePair(Of String, Object) In values
                            texts(pair.Key) = FieldText(pair.Value)
                        Next
                        Dim name As String = FieldText(ValueOf(values, "FileLeafRef"))
                        Dim itemResult As New ListItemRequestResult(name, FieldText(ValueOf(values, "Title")), FieldText(ValueOf(values, "FileRef")), CStr(item.Id), isFolder)
                        itemResult.ListItemAllFieldsText = texts
                        itemResult.ListItemAllFields = values
                        itemResult.ListItem = item
                        itemResult.ListUrl = list.RootFolder.ServerRelativeUrl
                        ' The list's base type names its items (a library's by file name, SPTreeView's ListItemCollectHandler).
                        itemResult.BaseType = CInt(list.BaseType)
                        itemResult.ItemCount = total
                        itemResult.BatchItemCount = total
                        result = itemResult
                    End If
                    result.Count = total

                    If request.CollectFolderOnly AndAlso Not isFolder Then
                        request.OnIgnore(result)
                    Else
                        request.OnCollect(result)
                    End If
                Next
            Catch ex As Exception
                state = ListItemCollectState.EndByError
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectListItems", request.Url, ex.Message)
            Finally
                request.OnEndCollect(state)
            End Try
        End Sub

        Private Shared Function ValueOf(ByVal values As Dictionary(Of String, Object), ByVal name As String) As Object
            Dim value As Object = Nothing
            values.TryGetValue(name, value)
            Return value
        End Function

        ''' <summary>Text form of a field value, in the id;#text form of the web services for lookups.</summary>
        Private Shared Function FieldText(ByVal value As Object) As String
            If value Is Nothing Then Return String.Empty
            If TypeOf value Is FieldLookupValue Then
                Dim lookup As FieldLookupValue = CType(value, FieldLookupValue)
                Return lookup.LookupId & ";#" & lookup.LookupValue
            End If
            If TypeOf value Is FieldUrlValue Then
                Dim link As FieldUrlValue = CType(value, FieldUrlValue)
                Return link.Url & ", " & link.Description
            End If
            If TypeOf value Is DateTime Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss")
            Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Reads the master pages, template, navigation flags and last change of a web.</summary>
        Friend Sub GetWebInfo(ByVal web As SPWeb, ByRef masterUrl As String, ByRef webTemplate As String, ByRef customMasterUrl As String, ByRef quickLaunchEnabled As Boolean, ByRef treeViewEnabled As Boolean, ByRef quickLaunchNodes As List(Of NavigationNodes), ByRef inheritTopNavigation As Boolean, ByRef topNavigationNodes As List(Of NavigationNodes), ByRef lastItemModifiedDate As DateTime)
            Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(web.Url)
            Dim clientWeb As Web = context.Web
            context.Load(clientWeb)
            context.ExecuteQuery()
            masterUrl = clientWeb.MasterUrl
            customMasterUrl = clientWeb.CustomMasterUrl
            webTemplate = clientWeb.WebTemplate
            quickLaunchEnabled = clientWeb.QuickLaunchEnabled
            treeViewEnabled = clientWeb.TreeViewEnabled
            lastItemModifiedDate = clientWeb.LastItemModifiedDate
        End Sub

        ''' <summary>Internal names of the list's date and time fields, separated by ";".</summary>
        Friend Function GetListDateTimeMetadata(ByVal web As SPWeb, ByVal listId As Guid) As String
            Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(web.Url)
            Dim fields As FieldCollection = context.Web.Lists.GetById(listId).Fields
            context.Load(fields)
            context.ExecuteQuery()
            Dim names As New List(Of String)
            For Each field As Field In fields
                If field.FieldTypeKind = FieldType.DateTime Then names.Add(field.InternalName)
            Next
            Return String.Join(";", names)
        End Function

        Private Function RoleAssignmentsOf(ByVal context As ClientContext, ByVal securable As SecurableObject, ByRef hasUniqueRole As Boolean) As List(Of RoleAssignment)
            context.Load(securable, Function(s) s.HasUniqueRoleAssignments)
            Dim assignments As RoleAssignmentCollection = securable.RoleAssignments
            context.Load(assignments)
            context.ExecuteQuery()
            hasUniqueRole = securable.HasUniqueRoleAssignments
            Dim result As New List(Of RoleAssignment)
            For Each assignment As RoleAssignment In assignments
                context.Load(assignment.Member)
                context.Load(assignment.RoleDefinitionBindings)
                result.Add(assignment)
            Next
            context.ExecuteQuery()
            Return result
        End Function

        Friend Function GetAssociatedPermission(ByVal web As SPWeb, ByVal listId As Guid, ByVal itemId As String, ByRef hasUniqueRole As Boolean) As List(Of RoleAssignment)
            Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(web.Url)
            Return RoleAssignmentsOf(context, context.Web.Lists.GetById(listId).GetItemById(itemId), hasUniqueRole)
        End Function

        Friend Function GetPermissions(ByVal web As SPWeb, ByVal listId As Guid, ByVal itemId As String, ByRef hasUniqueRole As Boolean) As List(Of RoleAssignment)
            Return GetAssociatedPermission(web, listId, itemId, hasUniqueRole)
        End Function

        Friend Function GetItemPermissions(ByVal web As SPWeb, ByVal listId As Guid, ByVal itemId As String, ByRef hasUniqueRole As Boolean) As List(Of RoleAssignment)
            Return GetAssociatedPermission(web, listId, itemId, hasUniqueRole)
        End Function

        Friend Function GetAssociatedPermissions(ByVal web As SPWeb, ByVal listId As Guid) As List(Of RoleAssignment)
            Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(web.Url)
            Return RoleAssignmentsOf(context, context.Web.Lists.GetById(listId), False)
        End Function

        Friend Function GetWebPermissions(ByVal web As SPWeb) As List(Of RoleAssignment)
            Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(web.Url)
            Return RoleAssignmentsOf(context, context.Web, False)
        End Function

        Friend Sub DeleteAllWebPartsinPage(ByVal serverRelativeUrl As String, ByVal web As SPWeb)
            Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(web.Url)
            context.Load(context.Web, Function(w) w.ServerRelativeUrl)
            context.ExecuteQuery()
            Dim manager As WebParts.LimitedWebPartManager = context.Web.GetFileByServerRelativeUrl(context.Web.ServerRelativeUrl & serverRelativeUrl).GetLimitedWebPartManager(WebParts.PersonalizationScope.Shared)
            Dim parts As WebParts.WebPartDefinitionCollection = manager.WebParts
            context.Load(parts)
            context.ExecuteQuery()
            For Each part As WebParts.WebPartDefinition In parts.ToList()
                part.DeleteWebPart()
            Next
            context.ExecuteQuery()
        End Sub

        ''' <summary>Item ID of the first item whose showField equals the keyword; "-1" when none does.</summary>
        Friend Function SearchForUniqueIDForListColumnValue(ByVal keyword As String, ByVal web As SPWeb, ByVal listId As String, ByVal showField As String) As String
            Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(web.Url)
            Dim query As New CamlQuery()
            query.ViewXml = "<View Scope=""RecursiveAll""><Query><Where><Eq><FieldRef Name=""" & SecurityElementEscape(showField) & """ /><Value Type=""Text"">" & SecurityElementEscape(keyword) & "</Value></Eq></Where></Query><RowLimit>1</RowLimit></View>"
            Dim items As ListItemCollection = context.Web.Lists.GetById(New Guid(listId)).GetItems(query)
            context.Load(items)
            context.ExecuteQuery()
            For Each item As ListItem In items
                Return CStr(item.Id)
            Next
            Return "-1"
        End Function

        Private Shared Function SecurityElementEscape(ByVal text As String) As String
            Return System.Security.SecurityElement.Escape(text)
        End Function

        ''' <summary>Site content types as SPContentType objects, their schemas joined in ctXml.</summary>
        Friend Sub GetSiteContentTypes(ByVal web As SPWeb, ByRef ctXml As StringBuilder, ByRef contentTypes As ArrayList)
            Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(web.Url)
            Dim types As ContentTypeCollection = context.Web.ContentTypes
            context.Load(types)
            context.ExecuteQuery()
            If ctXml Is Nothing Then ctXml = New StringBuilder()
            For Each type As ContentType In types
                ctXml.Append(type.SchemaXml)
                Dim schema As New XmlDocument()
                schema.LoadXml(type.SchemaXml)
                contentTypes.Add(New SPContentType(type.Name, type.StringId, schema.DocumentElement, web))
            Next
        End Sub

        Friend Function CreateSiteContentTypes(ByVal web As SPWeb, ByVal contentTypes As List(Of SPContentType)) As String
            Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(web.Url)
            Dim failed As New List(Of String)
            For Each type As SPContentType In contentTypes
                Try
                    Dim info As New ContentTypeCreationInformation()
                    info.Name = type.Name
                    info.Description = type.Description
                    info.Group = type.Group
                    context.Web.ContentTypes.Add(info)
                    context.ExecuteQuery()
                Catch ex As Exception
                    failed.Add(type.Name)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateSiteContentTypes", type.Name, ex.Message)
                End Try
            Next
            Return String.Join(";", failed)
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class CSOMRequestManager

        ''' <summary>The first file, folder or item of a list folder that a CAML query matches.</summary>
        Friend Function GetRemoteObjectByReference(ByVal web As SPWeb, ByVal list As SPList, ByVal queryXml As String, ByVal folderUrl As String, ByRef type As RemoteObjectType) As Object
            type = RemoteObjectType.Unknown
            Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(web.Url)
            Dim query As New CamlQuery()
            query.ViewXml = "<View Scope=""RecursiveAll""><Query>" & queryXml & "</Query><RowLimit>1</RowLimit></View>"
            If Not String.IsNullOrEmpty(folderUrl) Then query.FolderServerRelativeUrl = folderUrl
            Dim items As ListItemCollection = context.Web.Lists.GetById(list.ID).GetItems(query)
            context.Load(items)
            context.ExecuteQuery()
            For Each item As ListItem In items
                Dim values As Dictionary(Of String, Object) = item.FieldValues
                Dim texts As New Dictionary(Of String, String)
                For Each pair As KeyValuePair(Of String, Object) In values
                    texts(pair.Key) = FieldText(pair.Value)
                Next
                Dim name As String = FieldText(ValueOf(values, "FileLeafRef"))
                Dim url As String = FieldText(ValueOf(values, "FileRef"))
                If item.FileSystemObjectType = FileSystemObjectType.Folder Then
                    type = RemoteObjectType.Folder
                    Return New SPFolder(name, url, texts, values, Nothing, list)
                ElseIf list.BaseType = 1 Then
                    type = RemoteObjectType.File
                    Return New SPFile(name, url, texts, values, Nothing, list)
                Else
                    type = RemoteObjectType.ListItem
                    Return New SPListItem(name, url, Nothing, list)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Reports every folder and file of the list to the inventory request: folders with their
        ''' item count, files with their size and, with collectVersions, their version count.
        ''' </summary>
        Friend Sub DetermineInventory(ByVal request As ICollectInventoryRequest, ByVal list As SPList, ByVal collectVersions As Boolean)
            ReportInventory(request, list, collectVersions, True)
        End Sub

        ''' <summary>Reports the folders and files directly under the list's root folder.</summary>
        Friend Sub DetermineExplorerSubInventory(ByVal request As ICollectInventoryRequest, ByVal list As SPList)
            ReportInventory(request, list, False, False)
        End Sub

        Private Sub ReportInventory(ByVal request As ICollectInventoryRequest, ByVal list As SPList, ByVal collectVersions As Boolean, ByVal recursive As Boolean)
            Dim context As ClientContext = m_HttpRequestManager.CreateClientContext(list.ParentWeb.Url)
            Dim query As New CamlQuery()
            query.ViewXml = If(recursive, "<View Scope=""RecursiveAll""><Query></Query></View>", "<View><Query></Query></View>")
            Dim items As ListItemCollection = context.Web.Lists.GetById(list.ID).GetItems(query)
            context.Load(items)
            context.ExecuteQuery()
            Dim authority As String = New Uri(list.ParentWeb.Url).GetLeftPart(UriPartial.Authority)
            For Each item As ListItem In items
                Dim values As Dictionary(Of String, Object) = item.FieldValues
                Dim name As String = FieldText(ValueOf(values, "FileLeafRef"))
                Dim url As String = FieldText(ValueOf(values, "FileRef"))
                Dim parentUrl As String = authority & url.Substring(0, Math.Max(0, url.LastIndexOf("/"c)))
                Dim result As InventoryRequestResult
                If item.FileSystemObjectType = FileSystemObjectType.Folder Then
                    Dim childCount As Integer = 0
                    Integer.TryParse(FieldText(ValueOf(values, "ItemChildCount")), childCount)
                    result = New InventoryRequestResult(CInt(RemoteObjectType.Folder), name, authority & url, parentUrl, childCount)
                Else
                    Dim versionCount As Integer = 0
                    If collectVersions Then
                        Dim versions As FileVersionCollection = item.File.Versions
                        context.Load(versions)
                        context.ExecuteQuery()
                        versionCount = versions.Count
                    End If
                    result = New InventoryRequestResult(CInt(RemoteObjectType.File), authority & url, parentUrl, versionCount, 0, True)
                    Dim size As Double = 0
                    Double.TryParse(FieldText(ValueOf(values, "File_x0020_Size")), size)
                    result.Size = size
                End If
                result.ID = CStr(item.Id)
                result.ListType = list.ServerTemplate
                result.BaseType = list.BaseType
                request.OnCollect(result)
            Next
        End Sub

    End Class

End Namespace
