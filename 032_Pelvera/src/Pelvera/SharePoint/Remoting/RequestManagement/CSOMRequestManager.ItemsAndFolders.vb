' Writes to SharePoint lists through the client object model: it creates document sets and
' folders, deletes folders and list items, and updates the field values of list items and files.
' Each method opens its own ClientContext from web.RequestManager for web.Url and disposes it
' before returning, so calls share no client state. The property-writing methods strip a fixed set
' of system field names from the caller's NameValueCollection, then write each remaining non-empty
' value onto the item, parsing date keys found in timeZoneList with the list's locale. Create and
' delete failures are logged and rethrown, while update failures are logged and returned as False.
Imports Microsoft.SharePoint.Client.Taxonomy
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.DirectoryServices.AccountManagement
Imports System.Globalization
Imports System.Linq
Imports System.ServiceModel
Imports System.Web
Imports System.Web.Services.Protocols
Imports Pelvera.SharePoint.Remoting

Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application.Logging
Imports System.Linq.Expressions

Imports Pelvera.SharePoint.Remoting.SPWcfDomainServices

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class CSOMRequestManager

        ''' <summary>
        ''' Creates a folder item in the list one level above ServerRelativeUrl, gives it
        ''' ContentTypeId, marks it as a document set and copies the planning properties onto it in
        ''' a single round trip. Any failure is logged and rethrown, so the method returns True or
        ''' throws.
        ''' </summary>
        Friend Function CreateDocumentSet(ByVal web As SPWeb, ByVal list As SPList, ByVal ItemName As String, ByVal ContentTypeId As String, ByVal ServerRelativeUrl As String, ByVal planningPropertyValues As Collections.Specialized.NameValueCollection, ByVal timeZoneList As Dictionary(Of String, DateTimeKind)) As Boolean

            Dim tResult As Boolean = True

            Dim errorMessage As String = String.Empty

            Dim folderPath As String = String.Empty
            Dim context As ClientContext = Nothing
            Dim folder As Microsoft.SharePoint.Client.List = Nothing
            Dim item As Microsoft.SharePoint.Client.ListItem = Nothing
            Dim itemCreateInfo As Microsoft.SharePoint.Client.ListItemCreationInformation = Nothing
            Try
                ' The collection object is shared with the caller, so these keys also disappear
                ' from the caller's copy. Unlike CreateFolder, ContentTypeId is not removed here.
                ' Because the loop below runs after the ContentTypeId parameter is assigned, a
                ' ContentTypeId entry in the collection overwrites that parameter value.
                If (planningPropertyValues IsNot Nothing) Then
                    planningPropertyValues.Remove("FSObjType")
                    planningPropertyValues.Remove("BaseName")
                    planningPropertyValues.Remove("PreviewOnForm")
                    planningPropertyValues.Remove("FileType")
                    planningPropertyValues.Remove("ImageSize")
                    planningPropertyValues.Remove("Merge")
                    planningPropertyValues.Remove("ReLink")
                    planningPropertyValues.Remove("ContentType")
                    planningPropertyValues.Remove("DocIcon")
                    planningPropertyValues.Remove("ID")
                End If

                context = web.RequestManager.CreateClientContext(web.Url)
                ' The last path segment is the new item's own name, so it is cut off to get the
                ' parent folder: "/sites/a/Docs/Set1" becomes "/sites/a/Docs". A URL with no "/"
                ' makes Substring throw, and the general handler turns that into a failure.
                ServerRelativeUrl = ServerRelativeUrl.Substring(0, ServerRelativeUrl.LastIndexOf("/"))
                ' Adds a leading slash when it is missing, so "Docs/Set1" ends up as "/Docs".
                folderPath = IIf(ServerRelativeUrl.StartsWith("/"), ServerRelativeUrl, "/" + ServerRelativeUrl)
                folder = context.Web.Lists.GetById(list.ID)

                itemCreateInfo = New Microsoft.SharePoint.Client.ListItemCreationInformation()
                itemCreateInfo.UnderlyingObjectType = FileSystemObjectType.Folder
                itemCreateInfo.LeafName = ItemName
                itemCreateInfo.FolderUrl = folderPath
                item = folder.AddItem(itemCreateInfo)
                item("ContentTypeId") = ContentTypeId
                item("Title") = ItemName

                ' Setting this field to "SharePoint.DocumentSet" is what makes the new folder a
                ' document set rather than an ordinary folder.
                item("HTML_x0020_File_x0020_Type") = "SharePoint.DocumentSet"

                ' Empty or missing values are skipped, so this path cannot clear a field. Keys
                ' listed in timeZoneList are treated as dates. Every other value is written as the
                ' raw string, and the server converts it.
                For Each keys As String In planningPropertyValues.Keys
                    If (Not String.IsNullOrEmpty(planningPropertyValues(keys))) Then
                        If (timeZoneList.ContainsKey(keys)) Then
                            Dim cultureinfo As New CultureInfo(list.Locale)
                            Dim datetimevalue As DateTime = DateTime.Now()
                            ' On a failed parse the field is not written.
                            Dim isDateParsed As Boolean = DateTime.TryParse(planningPropertyValues(keys), cultureinfo, System.Globalization.DateTimeStyles.None, datetimevalue)
                            ' Replaces the Kind with the one configured for this field without
                            ' shifting the clock time: a value parsed as 10:00 stays 10:00 whether
                            ' it is marked Utc or Local. Day and month order follows the list's
                            ' locale, with month first under en-US and day first under en-GB.
                            datetimevalue = New DateTime(datetimevalue.Ticks, timeZoneList(keys))
                            If isDateParsed Then item(keys) = datetimevalue
                        Else
                            item(keys) = planningPropertyValues(keys)
                        End If
                    End If
                Next
                item.Update()
                ' Nothing is sent to the server before this call. The add, the field writes and
                ' Update all travel together in this one round trip.
                context.ExecuteQuery()
            Catch ex As ServerException
                ' When the server supplies its own error text in ServerErrorValue, that text is
                ' logged and becomes the message of the rethrown exception. Otherwise the
                ' exception's Message is used.
                If ex.ServerErrorValue Is Nothing = False Then
                    errorMessage = ex.ServerErrorValue
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateDocumentSet", "Document set creation error", ex.Message, ex.ServerErrorValue)
                Else
                    errorMessage = ex.Message
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateDocumentSet", "Document set creation error", ex.Message)
                End If
                tResult = False
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateDocumentSet", "Document set creation error", ex.Message)
                tResult = False
            Finally
                If context IsNot Nothing Then
                    context.Dispose()
                End If
            End Try

            ' Runs after the context has been disposed and turns every caught failure into a plain
            ' Exception. Callers therefore lose the original exception type, but they always see a
            ' failure as an exception and never as a False result.
            If tResult = False Then
                Throw New Exception(errorMessage)
            End If

            Return tResult
        End Function

        ''' <summary>
        ''' Creates a folder item under the parent of ServerRelativeUrl with the given content type
        ''' and planning properties. On success it returns the new list item ID through folderId.
        ''' Failures are logged and rethrown as a plain Exception.
        ''' </summary>
        Friend Function CreateFolder(ByVal web As SPWeb, ByVal list As SPList, ByVal ItemName As String, ByVal ContentTypeId As String, ByVal ServerRelativeUrl As String, ByVal planningPropertyValues As Collections.Specialized.NameValueCollection, ByVal timeZoneList As Dictionary(Of String, DateTimeKind), ByRef folderId As Integer) As Boolean

            Dim tResult As Boolean = True
            Dim errorMessage As String = String.Empty
            Dim Name As String = String.Empty
            Dim folderpath As String = String.Empty
            Dim relativeLocation As String = String.Empty
            Dim listId As Guid = Nothing
            Dim folder As Microsoft.SharePoint.Client.List = Nothing
            Dim item As Microsoft.SharePoint.Client.ListItem = Nothing
            Dim itemCreateInfo As Microsoft.SharePoint.Client.ListItemCreationInformation = Nothing

            Try

                Name = ItemName
                listId = list.ID
                folderpath = ServerRelativeUrl
                ' Drops the last segment to get the parent folder, so "Docs/Reports/Q1" gives
                ' "Docs/Reports". Unlike CreateDocumentSet, this method adds no leading slash, so
                ' FolderUrl receives the trimmed string exactly as it is.
                relativeLocation = folderpath.Substring(0, folderpath.LastIndexOf("/"))
                If (planningPropertyValues IsNot Nothing) Then
                    planningPropertyValues.Remove("FSObjType")
                    planningPropertyValues.Remove("BaseName")
                    planningPropertyValues.Remove("PreviewOnForm")
                    planningPropertyValues.Remove("FileType")
                    planningPropertyValues.Remove("ImageSize")
                    planningPropertyValues.Remove("Merge")
                    planningPropertyValues.Remove("ReLink")
                    planningPropertyValues.Remove("ContentType")
                    ' This list also removes ContentTypeId and _ModerationStatus. As a result, the
                    ' collection cannot override the ContentTypeId parameter, and no approval
                    ' status is written when the folder is created.
                    planningPropertyValues.Remove("ContentTypeId")
                    planningPropertyValues.Remove("DocIcon")
                    planningPropertyValues.Remove("_ModerationStatus")
                    planningPropertyValues.Remove("ID")
                End If

                Using context As ClientContext = web.RequestManager.CreateClientContext(web.Url)

                    folder = context.Web.Lists.GetById(listId)

                    itemCreateInfo = New Microsoft.SharePoint.Client.ListItemCreationInformation()
                    itemCreateInfo.UnderlyingObjectType = FileSystemObjectType.Folder
                    itemCreateInfo.LeafName = Name
                    itemCreateInfo.FolderUrl = relativeLocation
                    item = folder.AddItem(itemCreateInfo)
                    item("ContentTypeId") = ContentTypeId
                    item("Title") = Name

                    If planningPropertyValues.Count > 0 Then
                        For Each keys As String In planningPropertyValues.Keys
                            If (Not String.IsNullOrEmpty(planningPropertyValues(keys))) Then
                                If (timeZoneList.ContainsKey(keys)) Then
                                    Dim cultureinfo As New CultureInfo(list.Locale)
                                    Dim datetimevalue As DateTime = DateTime.Now()
                                    Dim isDateParsed As Boolean = DateTime.TryParse(planningPropertyValues(keys), cultureinfo, System.Globalization.DateTimeStyles.None, datetimevalue)
                                    ' Uses the same date handling as CreateDocumentSet: the value
                                    ' is parsed with the list's locale, its Kind is taken from
                                    ' timeZoneList, and the field is left unset when parsing
                                    ' fails.
                                    datetimevalue = New DateTime(datetimevalue.Ticks, timeZoneList(keys))
                                    If isDateParsed Then item(keys) = datetimevalue
                                Else
                                    item(keys) = planningPropertyValues(keys)
                                End If
                            End If
                        Next
                    End If
                    item.Update()
                    context.ExecuteQuery()
                    ' The item's Id exists only after ExecuteQuery has created the item on the
                    ' server. folderId is therefore assigned after the round trip and stays
                    ' unchanged when any earlier step fails.
                    folderId = item.Id
                End Using

            Catch se As ServerException
                If se.ServerErrorValue Is Nothing = False Then
                    errorMessage = se.ServerErrorValue
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateFolder", "ServerException", se.Message, se.ServerErrorValue)
                Else
                    errorMessage = se.Message
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateFolder", "ServerException", se.Message)
                End If
                tResult = False
            Catch ex As Exception
                errorMessage = ex.Message
                ' ServerException is caught first, so only non-server failures reach this handler.
                ' The log entry includes the folder name, list ID and parent location, which
                ' identify which creation failed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateFolder", "Common Exception", Name, listId, relativeLocation, ex.Message)
                tResult = False
            End Try

            If tResult = False Then
                Throw New Exception(errorMessage)
            End If

            Return tResult
        End Function

        ''' <summary>
        ''' Deletes the folder at serverRelativeUrl, adding a leading slash when it is missing.
        ''' GetFolderByServerRelativeUrl and DeleteObject are only queued, so a missing folder
        ''' surfaces as an error from ExecuteQuery. That error is logged with the path and rethrown.
        ''' </summary>
        Friend Function DeleteFolderCSOM(ByVal web As SPWeb, ByVal serverRelativeUrl As String) As Boolean
            Dim tResult As Boolean = True
            Dim errormessage As String = String.Empty
            Dim folderpath As String = String.Empty
            Dim folder As Microsoft.SharePoint.Client.Folder = Nothing
            Dim context As ClientContext = Nothing
            Try
                context = web.RequestManager.CreateClientContext(web.Url)
                folderpath = IIf(serverRelativeUrl.StartsWith("/"), serverRelativeUrl, "/" + serverRelativeUrl)
                folder = context.Web.GetFolderByServerRelativeUrl(folderpath)
                folder.DeleteObject()
                context.ExecuteQuery()
            Catch ex As Exception
                errormessage = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "DeleteFolderCSOM", folderpath, ex.Message)
                tResult = False
            Finally
                If context IsNot Nothing Then
                    context.Dispose()
                End If
            End Try

            If tResult = False Then
                Throw New Exception(errormessage)
            End If

            Return tResult
        End Function

        ''' <summary>
        ''' Deletes one list item, identified by list ID and item ID, using two round trips. Any
        ''' failure is logged under "RPC" with the item ID and rethrown as a plain Exception.
        ''' </summary>
        Friend Function DeleteItem(ByVal web As SPWeb, ByVal ItemId As Integer, ByVal listID As System.Guid) As Boolean
            Dim tResult As Boolean = True
            Dim errormessage As String = String.Empty
            Dim context As ClientContext = Nothing
            Dim item As Microsoft.SharePoint.Client.ListItem = Nothing
            Dim list As Microsoft.SharePoint.Client.List = Nothing
            Dim lists As Microsoft.SharePoint.Client.ListCollection = Nothing
            Try
                context = web.RequestManager.CreateClientContext(web.Url)
                lists = context.Web.Lists
                context.Load(lists)
                ' The first round trip loads the web's list collection before the list is looked
                ' up by ID.
                context.ExecuteQuery()
                list = lists.GetById(listID)
                item = list.GetItemById(ItemId)
                context.Load(item)
                ' Load and DeleteObject are queued together and sent in the second ExecuteQuery.
                item.DeleteObject()
                context.ExecuteQuery()
            Catch ex As Exception
                errormessage = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RPC", "DeleteItem", ItemId.ToString(), ex.Message)
                tResult = False
            Finally
                If context IsNot Nothing Then
                    context.Dispose()
                End If
            End Try

            If tResult = False Then
                Throw New Exception(errormessage)
            End If

            Return tResult
        End Function
        ''' <summary>
        ''' Writes planning properties onto an existing list item found by ID and returns its UI
        ''' version string through versionValue. Approval fields are held back and written in a
        ''' second update only when moderation applies. Unlike the create methods, this method
        ''' reports failure by logging and returning False, not by throwing.
        ''' </summary>
        Friend Function UpdateItemMetaData(ByVal web As SPWeb, ByVal list As SPList, ByVal itemId As Integer, ByVal planProp As NameValueCollection, ByVal timeZoneList As Dictionary(Of String, DateTimeKind), ByRef versionValue As String) As Boolean
            Dim tReturn As Boolean = True
            Dim permissions As BasePermissions = Nothing
            Try
                Using context As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                    Dim modifiedDate As DateTime = DateTime.MinValue
                    Dim mcEnabled As Boolean = False
                    Dim lItem As ListItem = Nothing
                    Dim itemList As List = Nothing
                    lItem = context.Web.Lists.GetById(list.ID).GetItemById(itemId)
                    itemList = lItem.ParentList

                    If (planProp IsNot Nothing) Then
                        planProp.Remove("FSObjType")
                        planProp.Remove("BaseName")
                        planProp.Remove("PreviewOnForm")
                        planProp.Remove("FileType")
                        planProp.Remove("ImageSize")
                        planProp.Remove("Merge")
                        planProp.Remove("ReLink")
                        planProp.Remove("ContentType")
                        planProp.Remove("DocIcon")
                        planProp.Remove("ID")
                    End If

                    For Each keys As String In planProp.Keys
                        If (Not String.IsNullOrEmpty(planProp(keys))) Then
                            ' _ModerationStatus and _ModerationComments are never written in the
                            ' first update. When either has a value, the loop only sets mcEnabled
                            ' so that both can be applied afterwards. The name match ignores case.
                            If (String.Equals(keys, "_ModerationStatus", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(keys, "_ModerationComments", StringComparison.InvariantCultureIgnoreCase)) Then
                                mcEnabled = True
                                Continue For
                            End If
                            If (timeZoneList.ContainsKey(keys)) Then
                                Dim cultureinfo As New CultureInfo(list.Locale)
                                Dim datetimevalue As DateTime = DateTime.Now()
                                Dim isDateParsed As Boolean = DateTime.TryParse(planProp(keys), cultureinfo, System.Globalization.DateTimeStyles.None, datetimevalue)
                                datetimevalue = New DateTime(datetimevalue.Ticks, timeZoneList(keys))
                                If isDateParsed Then lItem(keys) = datetimevalue
                            Else
                                lItem(keys) = planProp(keys)
                            End If
                        End If
                    Next
                    lItem.Update()
                    ' Commits the ordinary field values before approval is considered. They stay
                    ' saved even if the approval step is skipped or later fails; in the failure
                    ' case the method still returns False.
                    context.ExecuteQuery()
                    permissions = list.EffectiveBasePermissions
                    ' Approval fields are written only when three conditions hold: at least one of
                    ' them was supplied, the passed list's effective permissions include
                    ' ApproveItems, and the list has moderation enabled. Otherwise they are
                    ' dropped without any message.
                    If mcEnabled And (permissions IsNot Nothing AndAlso permissions.Has(PermissionKind.ApproveItems)) AndAlso list.EnableModeration Then
                        modifiedDate = DateTime.Now()
                        Dim modifiedString As String
                        Dim editorString As String
                        ' Modified and Editor from the collection are re-applied alongside the
                        ' approval fields, each only when non-empty. Here Modified is written as
                        ' the raw string and is not parsed by locale.
                        modifiedString = planProp("Modified")
                        If (Not String.IsNullOrEmpty(modifiedString)) Then
                            lItem("Modified") = modifiedString
                        End If
                        editorString = planProp("Editor")
                        If (Not String.IsNullOrEmpty(editorString)) Then
                            lItem("Editor") = editorString
                        End If
                        ' GetApprovalStatus converts the supplied status text into the value
                        ' written to _ModerationStatus.
                        lItem("_ModerationStatus") = GetApprovalStatus(planProp("_ModerationStatus"))
                        lItem("_ModerationComments") = planProp("_ModerationComments")
                        lItem.Update()
                        context.ExecuteQuery()
                    End If
                    ' Reads versionValue from the client-side item after the last ExecuteQuery.
                    versionValue = lItem("_UIVersionString")
                    tReturn = True
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Updating Items", ex.Message)
                tReturn = False
            End Try
            Return tReturn
        End Function

        ''' <summary>
        ''' Updates the metadata of the file at serverrelativeurl. If nobody holds the file, it is
        ''' checked out first and checked back in with comment afterwards, under the conditions
        ''' below. The UI version string and file size come back through the ByRef parameters, and
        ''' any failure is logged and returned as False.
        ''' </summary>
        Friend Function UpdateFileMetaData(ByVal web As SPWeb, ByVal list As SPList, ByVal serverrelativeurl As String, ByVal planProp As NameValueCollection, ByVal timeZoneList As Dictionary(Of String, DateTimeKind), ByVal comment As String, ByRef fileSize As String, ByRef versionValue As String) As Boolean
            Dim tReturn As Boolean = True
            Dim permissions As BasePermissions = Nothing
            Try
                Using context As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                    Dim modifiedDate As DateTime = DateTime.MinValue
                    Dim isApprovalPropChanged As Boolean = False
                    Dim CheckOutDone As Boolean = False
                    ' Server-relative URLs must start with "/", so one is added when it is
                    ' missing.
                    If (Not serverrelativeurl.StartsWith("/")) Then
                        serverrelativeurl = "/" + serverrelativeurl
                    End If
                    Dim clientWeb As Web = context.Web
                    Dim file As File = clientWeb.GetFileByServerRelativeUrl(serverrelativeurl)
                    Dim litem As ListItem = file.ListItemAllFields
                    Dim itemList As List = litem.ParentList
                    If (planProp IsNot Nothing) Then
                        planProp.Remove("FSObjType")
                        planProp.Remove("BaseName")
                        planProp.Remove("PreviewOnForm")
                        planProp.Remove("FileType")
                        planProp.Remove("ImageSize")
                        planProp.Remove("Merge")
                        planProp.Remove("ReLink")
                        planProp.Remove("ContentType")
                        planProp.Remove("DocIcon")
                        planProp.Remove("ID")
                    End If
                    'setting property values for item
                    context.Load(litem)
                    ' This first round trip loads the item so that CheckoutUser can be read.
                    context.ExecuteQuery()
                    ' A file that is already checked out, by anyone, is not checked out again;
                    ' CheckOutDone then stays False and this method never checks the file in. The
                    ' CheckOut call is queued and sent together with the field update below.
                    If (litem("CheckoutUser") Is Nothing) Then
                        file.CheckOut()
                        CheckOutDone = True
                    End If
                    For Each keys As String In planProp.Keys
                        If (Not String.IsNullOrEmpty(planProp(keys))) Then
                            If (String.Equals(keys, "_ModerationStatus", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(keys, "_ModerationComments", StringComparison.InvariantCultureIgnoreCase)) Then
                                isApprovalPropChanged = True
                                Continue For
                            End If
                            If (timeZoneList.ContainsKey(keys)) Then
                                Dim cultureinfo As New CultureInfo(list.Locale)
                                Dim datetimevalue As DateTime = DateTime.Now()
                                Dim isDateParsed As Boolean = DateTime.TryParse(planProp(keys), cultureinfo, System.Globalization.DateTimeStyles.None, datetimevalue)
                                datetimevalue = New DateTime(datetimevalue.Ticks, timeZoneList(keys))
                                If isDateParsed Then litem(keys) = datetimevalue
                            Else
                                litem(keys) = planProp(keys)
                            End If
                        End If
                    Next
                    litem.Update()
                    context.ExecuteQuery()
                    permissions = list.EffectiveBasePermissions
                    If isApprovalPropChanged And (permissions IsNot Nothing AndAlso permissions.Has(PermissionKind.ApproveItems)) AndAlso list.EnableModeration Then
                        modifiedDate = DateTime.Now()
                        Dim modifiedString As String
                        Dim editorString As String
                        modifiedString = planProp("Modified")
                        If (Not String.IsNullOrEmpty(modifiedString)) Then
                            Dim cultureinfo As New CultureInfo(list.Locale)
                            Dim datetimevalue As DateTime = DateTime.Now()
                            Dim isDateParsed As Boolean = DateTime.TryParse(planProp("Modified"), cultureinfo, System.Globalization.DateTimeStyles.None, datetimevalue)
                            ' In the approval step, Modified is always parsed with the list's
                            ' locale and marked Utc, whatever Kind timeZoneList gives for
                            ' Modified. As elsewhere, the marking does not shift the clock time.
                            datetimevalue = New DateTime(datetimevalue.Ticks, System.DateTimeKind.Utc)
                            If isDateParsed Then litem("Modified") = datetimevalue
                        End If
                        editorString = planProp("Editor")
                        If (Not String.IsNullOrEmpty(editorString)) Then
                            litem("Editor") = editorString
                        End If
                        litem("_ModerationStatus") = GetApprovalStatus(planProp("_ModerationStatus"))
                        litem("_ModerationComments") = planProp("_ModerationComments")
                        litem.Update()
                        context.ExecuteQuery()
                    End If

                    ' Checks in only a file that this call checked out, while CheckoutUser still
                    ' reads as set and the list does not require checkout. OverwriteCheckIn
                    ' replaces the current version rather than adding a new one. On lists with
                    ' RequireCheckOut, the file is left checked out.
                    If CheckOutDone AndAlso litem("CheckoutUser") IsNot Nothing AndAlso Not list.RequireCheckOut Then
                        file.CheckIn(comment, CheckinType.OverwriteCheckIn)
                        context.ExecuteQuery()
                    End If
                    versionValue = litem("_UIVersionString")
                    ' fileSize receives the item's File_x0020_Size value as held on the
                    ' client-side item, and versionValue likewise receives its _UIVersionString.
                    fileSize = litem("File_x0020_Size")
                    tReturn = True
                End Using
            Catch ex As Exception
                ' The log entry uses the same source and method names as UpdateItemMetaData, so
                ' those fields alone cannot tell the two methods' failures apart.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItem", "UpdateMetadata", "Updating Items", ex.Message)
                tReturn = False
            End Try
            Return tReturn
        End Function

    End Class
End Namespace
