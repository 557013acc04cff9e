' These members of the request manager carry out list and list-item work through the SharePoint
' client object model: creating an item, reading a list or its schema, creating and deleting
' lists, switching versioning, and reading list properties. Each method opens its own
' ClientContext from siteWeb.RequestManager.CreateClientContext(siteWeb.Url), queues loads and
' updates, sends them with ExecuteQuery, and disposes the context before returning. No state is
' shared between calls. Most failures are written to ErrorLog.ActiveErrorLogWriter and reported as
' False, an empty string or Nothing, though CreateListOnCSOMMode can throw from the steps that run
' before its Try.
Imports Pelvera.SharePoint.Remoting.Data
Imports Pelvera.SharePoint.Remoting.Web
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class CSOMRequestManager
        ''' <summary>
        ''' Creates one item in targetList from propValues, then returns its id, FileRef, title and
        ''' UI version string through the ByRef arguments. Returns True on success; any exception is
        ''' logged and gives False. The caller's propValues collection is changed, because the
        ''' server-managed keys are removed from it.
        ''' </summary>
        Friend Function Edit(ByVal siteWeb As SPWeb, ByVal targetList As SPList, ByVal fileName As String, ByVal folder As String, ByVal propValues As System.Collections.Specialized.NameValueCollection, ByVal dateTimeList As Dictionary(Of String, System.DateTimeKind), ByRef id As Integer, ByRef refUrl As String, ByRef title As String, ByRef uiVersionString As String) As Boolean
            Try

                Dim context As ClientContext
                Dim bHasApprovePermission As Boolean
                Dim bIsFileSystemObject As Boolean

                Dim itemCreator As ListItemCreationInformation
                Dim item As ListItem
                Dim listItems As List
                Dim propNames As String

                ' The context is created outside the inner Try so the Finally can dispose it,
                ' while the outer Catch logs failures both here and in the body.
                context = siteWeb.RequestManager.CreateClientContext(siteWeb.Url)

                Try
                    bIsFileSystemObject = False
                    Dim DateFld As DateTime = DateTime.MinValue
                    Dim bSetModStatus As Boolean = False
                    Dim permissions As BasePermissions

                    listItems = context.Web.Lists.GetById(targetList.ID)
                    itemCreator = New ListItemCreationInformation
                    itemCreator.LeafName = fileName
                    itemCreator.FolderUrl = folder
                    item = Nothing

                    ' An FSObjType of "1" marks the new entry as a folder. Only when the list's
                    ' ServerTemplate is 108 does the discussion path below replace AddItem.
                    If Not propValues("FSObjType") Is Nothing AndAlso propValues("FSObjType") = "1" Then
                        itemCreator.UnderlyingObjectType = FileSystemObjectType.Folder
                        itemCreator.LeafName = fileName
                        bIsFileSystemObject = targetList.ServerTemplate = 108
                    End If

                    If bIsFileSystemObject Then
                        ' On the discussion path the item is created from the Title value alone.
                        ' itemCreator, with its leaf name and folder, is not used on this path.
                        item = Microsoft.SharePoint.Client.Utilities.Utility.CreateNewDiscussion(context, listItems, propValues("Title"))
                    Else
                        item = listItems.AddItem(itemCreator)
                    End If

                    ' These keys are taken out so the loop below never writes them as field
                    ' values. NameValueCollection.Remove does nothing for a key that is absent.
                    If Not propValues Is Nothing Then
                        propValues.Remove("FSObjType")
                        propValues.Remove("BaseName")
                        propValues.Remove("PreviewOnForm")
                        propValues.Remove("FileType")
                        propValues.Remove("ImageSize")
                        propValues.Remove("Merge")
                        propValues.Remove("ReLink")
                        propValues.Remove("ContentType")
                        propValues.Remove("DocIcon")
                        propValues.Remove("ID")
                    End If

                    permissions = targetList.EffectiveBasePermissions
                    bHasApprovePermission = Not permissions Is Nothing AndAlso permissions.Has(PermissionKind.ApproveItems)
                    ' Keys with null or empty values are skipped. The two moderation keys are not
                    ' written in this pass; they only set bSetModStatus so the second round trip
                    ' can apply them.
                    For Each propNames In propValues.Keys
                        If Not String.IsNullOrEmpty(propValues(propNames)) Then
                            If String.Equals(propNames, "_ModerationStatus", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(propNames, "_ModerationComments", StringComparison.InvariantCultureIgnoreCase) Then
                                'Avoiding it when setting the values first time
                                bSetModStatus = True
                            ElseIf dateTimeList.ContainsKey(propNames) Then
                                ' The text is parsed with the culture built from the list's
                                ' Locale, so day and month order follow the list and not the
                                ' machine.
                                Dim regionalSetting As New System.Globalization.CultureInfo(targetList.Locale)
                                Dim val As DateTime = DateTime.Now
                                ' Dates are parsed in the list's locale. If parsing fails, the
                                ' field is not written.
                                Dim isDateParsed As Boolean = DateTime.TryParse(propValues(propNames), regionalSetting, System.Globalization.DateTimeStyles.None, val)
                                ' Only the Kind changes, taken from dateTimeList, and the ticks
                                ' stay the same. For example, a parsed 14:00 with Utc in
                                ' dateTimeList stays 14:00 but is marked as UTC.
                                val = New DateTime(val.Ticks, dateTimeList(propNames))
                                If isDateParsed Then item(propNames) = val
                            Else
                                item(propNames) = propValues(propNames)
                            End If
                        End If
                    Next

                    ' First round trip: the server creates the item with the queued values, and
                    ' Load asks it to return the item's fields so FieldValues is filled for the
                    ' reads further down.
                    item.Update()
                    context.Load(item)
                    context.ExecuteQuery()
                    permissions = targetList.EffectiveBasePermissions
                    ' The moderation fields are sent in a second update only when a moderation key
                    ' had a value, the list's permissions include ApproveItems, and moderation is
                    ' enabled on the list.
                    If ((bSetModStatus = True) And (Not permissions Is Nothing AndAlso permissions.Has(PermissionKind.ApproveItems)) AndAlso targetList.EnableModeration = True) Then
                        DateFld = DateTime.Now

                        ' Modified and Editor, when supplied, are set again so this update also
                        ' carries them.
                        If Not String.IsNullOrEmpty(propValues("Modified")) Then
                            item("Modified") = propValues("Modified")
                        End If
                        If Not String.IsNullOrEmpty(propValues("Editor")) Then
                            item("Editor") = propValues("Editor")
                        End If
                        item("_ModerationStatus") = GetApprovalStatus(propValues("_ModerationStatus"))
                        item("_ModerationComments") = propValues("_ModerationComments")

                        ' Second round trip. It reloads the item, so the values read below reflect
                        ' the moderation update.
                        item.Update()
                        context.Load(item)
                        context.ExecuteQuery()
                    End If

                    ' The title is taken from the first field present in the order Title,
                    ' LinkTitle, LinkTitleNoMenu. If none of them is present, the last TryGetValue
                    ' leaves title as Nothing.
                    refUrl = item("FileRef").ToString()
                    If (Not item.FieldValues.TryGetValue("Title", title)) Then
                        If Not item.FieldValues.TryGetValue("LinkTitle", title) Then
                            item.FieldValues.TryGetValue("LinkTitleNoMenu", title)
                        End If
                    End If

                    ' For template 103 the title comes from the URL field instead. A link whose
                    ' description is empty gives its Url, and otherwise gives its description.
                    If (targetList.ServerTemplate = 103) Then
                        Dim lnk As New FieldUrlValue
                        If (item.FieldValues.TryGetValue("URL", lnk)) Then
                            If Not lnk Is Nothing Then
                                If String.IsNullOrEmpty(lnk.Description) Then
                                    title = lnk.Url
                                Else
                                    title = lnk.Description
                                End If
                            End If
                        End If
                    End If

                    ' Both values are read from the field data returned by the last ExecuteQuery.
                    uiVersionString = item("_UIVersionString")
                    id = item.Id

                    Return True
                Finally
                    If Not context Is Nothing Then
                        context.Dispose()
                    End If
                End Try
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Creating NewItems ", ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Loads the list whose GUID is given as text, including DefaultViewUrl, in one round trip.
        ''' Failures are logged and not rethrown. The context is disposed before the method returns,
        ''' so callers should use only the properties that were loaded here.
        ''' </summary>
        Friend Function CSOMGetList(ByVal siteWeb As SPWeb, ByVal ListId As String) As List
            Dim sucess As Boolean = True
            Dim ErrorMessage As String = String.Empty
            Dim queryList As List = Nothing
            Dim context As ClientContext = Nothing
            Try

                context = siteWeb.RequestManager.CreateClientContext(siteWeb.Url)

                Dim clientList As Microsoft.SharePoint.Client.ListCollection = context.Web.Lists
                ' A ListId that is not a valid GUID throws here. The Catch below handles it, and
                ' queryList is still Nothing.
                Dim listGuid As New Guid(ListId)
                queryList = clientList.GetById(listGuid)
                context.Load(queryList)
                ' DefaultViewUrl is requested in the same batch as the default load.
                context.Load(queryList, Function(s) s.DefaultViewUrl)
                context.ExecuteQuery()

            Catch ex As Exception
                ErrorMessage = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "GetList", ex.Message)
            Finally
                If Not context Is Nothing Then
                    context.Dispose()
                End If
            End Try
            If (Not sucess) Then Throw New Exception(ErrorMessage)
            Return queryList
        End Function

        ''' <summary>
        ''' Returns the root element of the list's SchemaXml, which holds the field definitions. On
        ''' any error it logs and falls through, so the result is Nothing.
        ''' </summary>
        Friend Function CSOMList_Fields_XML(ByVal siteWeb As SPWeb, ByVal ListId As String) As System.Xml.XmlNode
            Dim Xml As System.Xml.XmlDocument
            Dim xmlNode As System.Xml.XmlNode
            Try
                Using context As Microsoft.SharePoint.Client.ClientContext = siteWeb.RequestManager.CreateClientContext(siteWeb.Url)

                    ' The web, the lists collection and the list's SchemaXml are each loaded in a
                    ' separate ExecuteQuery, which makes three round trips.
                    Dim clientWeb As Microsoft.SharePoint.Client.Web = context.Web
                    context.Load(clientWeb)
                    context.ExecuteQuery()

                    Dim clientlists As Microsoft.SharePoint.Client.ListCollection = clientWeb.Lists
                    context.Load(clientlists)
                    context.ExecuteQuery()

                    Dim listGuid = New Guid(ListId)
                    Dim clientList As List = clientlists.GetById(listGuid)
                    context.Load(clientList, Function(s) s.SchemaXml)
                    context.ExecuteQuery()

                    Xml = New System.Xml.XmlDocument()
                    ' LoadXml throws if the schema is not well-formed XML, and that case goes to
                    ' the logging Catch.
                    Xml.LoadXml(clientList.SchemaXml)

                    xmlNode = Xml.DocumentElement
                    Return xmlNode

                End Using

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CSOMList - fields xml", ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Creates a list modelled on sourceList and returns the absolute URL of the new list's
        ''' root, or an empty string if creation or configuration fails. The featureId and
        ''' documentTemplateType parsing runs before the Try, so bad values there throw to the
        ''' caller.
        ''' </summary>
        Friend Function CreateListOnCSOMMode(ByVal sourceList As SPList, ByVal siteWeb As SPWeb, ByVal templateId As Integer, ByVal documentTemplateType As String, ByVal featureId As String) As String
            Dim createdListUrl As String = String.Empty

            Using context As ClientContext = siteWeb.RequestManager.CreateClientContext(siteWeb.Url)
                Dim clientSideWeb As Microsoft.SharePoint.Client.Web = context.Web

                Dim creationInfo As New ListCreationInformation()

                creationInfo.Title = sourceList.Title
                creationInfo.Description = sourceList.Description
                If sourceList.OnQuickLaunch Then
                    creationInfo.QuickLaunchOption = QuickLaunchOptions.On
                Else
                    creationInfo.QuickLaunchOption = QuickLaunchOptions.Off
                End If

                creationInfo.TemplateFeatureId = New Guid(featureId)

                Select Case templateId
                    Case 600
                End Select
                creationInfo.TemplateType = CInt(templateId)
                ' Only template 101 uses documentTemplateType, which must parse as an integer.
                If templateId = 101 Then
                    creationInfo.DocumentTemplateType = Integer.Parse(documentTemplateType)
                End If

                Try
                    ' The list is created and its BaseType, DefaultViewUrl and ParentWebUrl are
                    ' fetched in one round trip, because the URL and the property copy below
                    ' depend on them.
                    Dim createdList As List = clientSideWeb.Lists.Add(creationInfo)
                    context.Load(createdList, Function(l) l.BaseType, Function(l) l.DefaultViewUrl, Function(l) l.ParentWebUrl)
                    context.ExecuteQuery()

                    ' The view page is cut from the end of the URL, along with a trailing Forms
                    ' folder if there is one. For example, "/x/Docs/Forms/AllItems.aspx" becomes
                    ' "/x/Docs/Forms" and then "/x/Docs", while "/x/Lists/Tasks/AllItems.aspx"
                    ' becomes "/x/Lists/Tasks".
                    createdListUrl = createdList.DefaultViewUrl.Substring(0, createdList.DefaultViewUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                    If (createdListUrl.EndsWith("/Forms")) Then
                        createdListUrl = createdListUrl.Substring(0, createdListUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                    End If

                    ' When the site Url ends with the server-relative ParentWebUrl, that suffix is
                    ' removed to leave the host part, and the list path is appended. For example,
                    ' a site Url of "H/x" with ParentWebUrl "/x" and list path "/x/Docs" gives
                    ' "H/x/Docs".
                    If (siteWeb.Url.EndsWith(createdList.ParentWebUrl, True, System.Globalization.CultureInfo.InvariantCulture)) Then
                        createdListUrl = siteWeb.Url.Remove(siteWeb.Url.LastIndexOf(createdList.ParentWebUrl, StringComparison.InvariantCultureIgnoreCase)) + createdListUrl
                    Else
                        createdListUrl = siteWeb.Url + createdListUrl
                    End If

                    ' Survey lists keep the server defaults, and none of the source settings below
                    ' are copied to them.
                    If Not (createdList.BaseType = BaseType.Survey) Then


                        createdList.EnableVersioning = sourceList.EnableVersioning
                        createdList.EnableMinorVersions = sourceList.EnableMinorVersion
                        createdList.DraftVersionVisibility = sourceList.DraftVersionVisibility
                        ' Content types are turned on when the source has more than two of them.
                        ' The template ids listed next turn them on regardless of that count.
                        createdList.ContentTypesEnabled = sourceList.ContentTypes.Count > 2
                        If templateId = 130 Or templateId = 108 Or templateId = 851 Or templateId = 480 Or templateId = 433 Or templateId = 106 Or templateId = 107 Or templateId = 150 Or templateId = 432 Or templateId = 404 Or templateId = 403 Or templateId = 405 Or templateId = 402 Then
                            createdList.ContentTypesEnabled = True
                        End If
                        ' Document libraries do not have EnableAttachments set.
                        If Not (createdList.BaseType = BaseType.DocumentLibrary) Then
                            createdList.EnableAttachments = sourceList.EnableAttachments
                        End If
                        ' When the source web's Version.Family is greater than 1, the folder
                        ' setting is copied from the source. Otherwise it is set to True only for
                        ' document libraries and left unchanged for other lists.
                        If (Not sourceList.ParentWeb.Version.Family <= 1) Then
                            createdList.EnableFolderCreation = sourceList.EnableFolderCreation
                        ElseIf (sourceList.BaseType = SPBaseType.DocumentLibrary) Then
                            createdList.EnableFolderCreation = True
                        End If
                        createdList.EnableModeration = sourceList.EnableModeration
                        createdList.ForceCheckout = sourceList.RequireCheckOut
                        ' This second round trip applies the copied settings. An exception here
                        ' also makes the method return an empty string, even though the list was
                        ' already created by the first ExecuteQuery.
                        createdList.Update()
                        context.ExecuteQuery()
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateList", ex.Message)
                    createdListUrl = String.Empty
                End Try

            End Using

            Return createdListUrl
        End Function
        ''' <summary>
        ''' Deletes the list found by title and returns True only when both round trips succeed. Any
        ''' exception is logged and gives False.
        ''' </summary>
        Friend Function CSOMDeleteList(ByVal siteWeb As SPWeb, ByVal listName As String, ByVal listUrl As String) As Boolean
            Dim result As Boolean = False
            Using context As Microsoft.SharePoint.Client.ClientContext = siteWeb.RequestManager.CreateClientContext(siteWeb.Url)
                Try

                    Dim oList As Microsoft.SharePoint.Client.List = context.Web.Lists.GetByTitle(listName)
                    context.Load(oList)
                    ' This first ExecuteQuery throws when no list has that title, so the delete is
                    ' never queued for a missing list.
                    context.ExecuteQuery()
                    oList.DeleteObject()
                    context.ExecuteQuery()
                    result = True
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "DeleteList", ex.Message)
                    result = False
                End Try
            End Using
            Return result
        End Function
        ''' <summary>
        ''' Turns versioning off on the server copy of sourceList, but only when sourceList's
        ''' effective permissions include ManageLists. Without that permission it returns False.
        ''' After a logged exception it reaches the end without a Return, so the result is False.
        ''' </summary>
        Friend Function DisableVersioning(ByVal siteWeb As SPWeb, ByVal sourceList As SPList) As Boolean
            Dim permissions As Microsoft.SharePoint.Client.BasePermissions = sourceList.EffectiveBasePermissions
            Try
                If Not permissions Is Nothing AndAlso permissions.Has(Microsoft.SharePoint.Client.PermissionKind.ManageLists) Then
                    Using context As Microsoft.SharePoint.Client.ClientContext = siteWeb.RequestManager.CreateClientContext(siteWeb.Url)
                        ' The list is not loaded first. The property change and Update go to the
                        ' server in a single ExecuteQuery.
                        Dim oList As Microsoft.SharePoint.Client.List = context.Web.Lists.GetById(sourceList.ID)
                        oList.EnableVersioning = False
                        oList.Update()
                        context.ExecuteQuery()
                    End Using
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "EnableVersioning", ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Sends sourceList's current EnableVersioning value to the server list, so the result
        ''' depends on that value and is not forced to True. The permission check and return values
        ''' work as in DisableVersioning.
        ''' </summary>
        Friend Function EnableVersioning(ByVal siteWeb As SPWeb, ByVal sourceList As SPList) As Boolean
            Dim permissions As Microsoft.SharePoint.Client.BasePermissions = sourceList.EffectiveBasePermissions
            Try
                If Not permissions Is Nothing AndAlso permissions.Has(Microsoft.SharePoint.Client.PermissionKind.ManageLists) Then
                    Using context As Microsoft.SharePoint.Client.ClientContext = siteWeb.RequestManager.CreateClientContext(siteWeb.Url)
                        Dim libList As Microsoft.SharePoint.Client.List = context.Web.Lists.GetById(sourceList.ID)
                        libList.EnableVersioning = sourceList.EnableVersioning
                        libList.Update()
                        context.ExecuteQuery()
                    End Using
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "EnableVersioning", ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Reads only ContentTypesEnabled and OnQuickLaunch in one round trip. If the query fails,
        ''' the error is logged with listId and both ByRef arguments keep the values the caller
        ''' passed in.
        ''' </summary>
        Friend Sub LoadListProperties(ByVal siteWeb As SPWeb, ByVal listId As Guid, ByRef enableContentType As Boolean, ByRef onQuickLaunch As Boolean)
            Using context As ClientContext = siteWeb.RequestManager.CreateClientContext(siteWeb.Url)
                Dim cList As List = context.Web.Lists.GetById(listId)
                context.Load(cList, Function(l) l.ContentTypesEnabled, Function(l) l.OnQuickLaunch)
                Try
                    context.ExecuteQuery()
                    enableContentType = cList.ContentTypesEnabled
                    onQuickLaunch = cList.OnQuickLaunch
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "LoadListProperties", listId, ex.Message)
                End Try
            End Using
        End Sub
        ''' <summary>
        ''' Returns the server-relative URL of the list's root folder, or Nothing after a logged
        ''' failure because control then leaves the Using without a Return.
        ''' </summary>
        Friend Function LoadRootFolderURL(ByVal siteWeb As SPWeb, ByVal ListId As Guid) As String
            Using context As ClientContext = siteWeb.RequestManager.CreateClientContext(siteWeb.Url)
                Dim cList As List
                Try

                    cList = context.Web.Lists.GetById(ListId)
                    context.Load(cList, Function(root) root.RootFolder)
                    context.ExecuteQuery()
                    Return cList.RootFolder.ServerRelativeUrl
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "LoadRootFolderURL", ex.Message)
                End Try
            End Using
        End Function

    End Class
End Namespace
