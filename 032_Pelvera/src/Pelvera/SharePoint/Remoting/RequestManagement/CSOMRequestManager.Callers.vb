' The CSOM request manager under the names and argument lists its callers use. Each member hands
' on to the implementation that the CSOMRequestManager files hold under another name.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Xml
Imports Microsoft.SharePoint.Client

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class CSOMRequestManager

        Friend Function CreateClient(ByVal url As String) As ClientContext
            Return CreateSimpleContext(url)
        End Function

        Friend Function CreateFormsClient(ByVal url As String) As ClientContext
            Return CreateFormsContext(url)
        End Function

        Friend Function CreateWindowsClient(ByVal url As String) As ClientContext
            Return CreateSimpleContext(url)
        End Function

        Friend Sub CollectLists(ByVal request As IListCollectRequest, ByVal extend As Boolean, ByVal fileName As String)
            CollectList(request, extend, fileName)
        End Sub

        Friend Sub CancelRequest()
            CancelCollect()
        End Sub

        Friend Function GetBingMapsKey(ByVal list As SPList) As String
            Return GetBingMapKey(list)
        End Function

        Friend Sub GetContentTypes(ByVal web As SPWeb, ByVal listId As Guid, ByRef contentTypes As ArrayList)
            GetListContentTypesCSOM(web, listId, contentTypes)
        End Sub

        Friend Function CreateListContentTypes(ByVal list As SPList, ByVal contentTypeNames As List(Of String)) As String
            Return AssociateContentTypes(list, contentTypeNames)
        End Function

        Friend Function AssociateSiteColumnsToList(ByVal list As SPList, ByVal columnTitles As List(Of String)) As String
            Return AssociateSiteColumns(list, columnTitles)
        End Function

        Friend Function UpdateListField(ByVal web As SPWeb, ByVal schemaXml As String, ByVal fieldId As Guid, ByVal listId As Guid) As Boolean
            Return UpdateField(web, schemaXml, fieldId, listId)
        End Function

        Friend Function GetColumnValueForID(ByVal itemId As String, ByVal web As SPWeb, ByVal listId As String, ByVal columnName As String) As String
            Return GetDisplayColumnValue(itemId, web, listId, columnName)
        End Function

        Friend Function GetClientWebByWebUrlWithContext(ByVal url As String) As SPWeb
            Return GetWebWithUrl(url)
        End Function

        Friend Function AddColumnInSharePoint(ByVal columns As List(Of ColumnDetails), ByVal web As SPWeb, Optional ByVal listTitle As String = "") As String()
            Return AddFields(columns, web, listTitle)
        End Function

        Friend Function GetVersionsCount(ByVal fileUrl As String, ByVal web As SPWeb) As Integer
            Return GetVersionCount(fileUrl, web)
        End Function

        Friend Function CheckOut(ByVal web As SPWeb, ByVal docUrl As String) As Boolean
            Return CheckOutDocumentCSOM(web, docUrl)
        End Function

        Friend Function CheckIn(ByVal web As SPWeb, ByVal docUrl As String, ByVal comment As String, ByVal checkInType As CheckinType) As Boolean
            Return CheckInDocumentCSOM(web, web.Url, docUrl, comment, checkInType)
        End Function

        Friend Function UndoCheckOut(ByVal web As SPWeb, ByVal docUrl As String) As Boolean
            Return UndoCheckoutDocumentCSOM(web, docUrl)
        End Function

        Friend Function GetFileContent(ByVal web As SPWeb, ByVal docUrl As String) As Stream
            Return OpenBinaryDirectNew(web, docUrl).Stream
        End Function

        Friend Function SaveBinary(ByVal web As SPWeb, ByVal name As String, ByVal stream As Stream, ByVal docUrl As String, ByVal metadata As NameValueCollection, ByRef versionLabel As String, ByRef sizeText As String, ByVal comment As String) As Boolean
            Return UploadDocumentCSOM(web, web.Url, stream, docUrl, metadata, versionLabel, sizeText)
        End Function

        Friend Function DeleteFileFolder(ByVal web As SPWeb, ByVal docUrl As String) As Boolean
            Return DeleteCSOM(web, docUrl)
        End Function

        Friend Function DeleteFolder(ByVal web As SPWeb, ByVal serverRelativeUrl As String) As Boolean
            Return DeleteFolderCSOM(web, serverRelativeUrl)
        End Function

        Friend Function UpdateFolderMetadata(ByVal web As SPWeb, ByVal docUrl As String, ByVal values As NameValueCollection, ByRef errorString As String) As Boolean
            Return UpdateFolderMetadataCSOM(web, docUrl, values, errorString)
        End Function

        Friend Function UpdateFileObject(ByVal web As SPWeb, ByVal list As SPList, ByVal serverRelativeUrl As String, ByVal values As NameValueCollection, ByVal timeZoneList As Dictionary(Of String, DateTimeKind), ByVal comment As String, ByRef fileSize As String, ByRef versionValue As String) As Boolean
            Return UpdateFileMetaData(web, list, serverRelativeUrl, values, timeZoneList, comment, fileSize, versionValue)
        End Function

        Friend Function GetListDefaultContentType(ByVal context As ClientContext, ByVal listId As Guid) As String
            Return GetDefaultContentTypeID(context, listId)
        End Function

        Friend Function GetEffectivePermissions(ByVal web As SPWeb, ByVal listId As Guid) As BasePermissions
            Return GetEffectiveListPermission(web, listId)
        End Function

        Friend Function HasUniqueRoleAssignment(ByVal web As SPWeb, ByVal listId As Guid) As Boolean
            Return HasUniqueListPermission(web, listId)
        End Function

        Friend Sub PrepareSPField(ByVal web As SPWeb, ByVal listId As Guid, ByRef enableContentType As Boolean, ByRef onQuickLaunch As Boolean)
            LoadListProperties(web, listId, enableContentType, onQuickLaunch)
        End Sub

        Friend Function CollectListFieldInformation(ByVal web As SPWeb, ByVal listId As String) As XmlNode
            Return CSOMList_Fields_XML(web, listId)
        End Function

        Friend Function CollectSharePoint2010FormsUrls(ByVal web As SPWeb, ByVal listId As Guid, ByVal webUrl As String) As List(Of String)
            Return GetCustomFormNames(web, listId, webUrl)
        End Function

        Friend Function GetViewDetail(ByVal web As SPWeb, ByVal listId As Guid, ByVal viewId As String) As XmlElement
            Return GetViewXmlResult(web, listId, viewId)
        End Function

        Friend Function UpdateView(ByVal listId As Guid, ByVal web As SPWeb, ByVal view As SPView, ByVal viewName As String, Optional ByVal create As Boolean = False) As XmlElement
            Return UpdateListView(listId, web, view, viewName, create)
        End Function

        Friend Function DeleteView(ByVal web As SPWeb, ByVal listId As Guid, ByVal viewId As String) As Boolean
            Return DeleteListView(web, listId, viewId)
        End Function

        Friend Function AddView(ByVal listId As Guid, ByVal list As SPList, ByVal view As SPView) As XmlElement
            Return CreateListView(listId, list, view)
        End Function

        Friend Function CreateList(ByVal sourceList As SPList, ByVal web As SPWeb, ByVal templateId As Integer, ByVal documentTemplateType As String, ByVal featureId As String) As String
            Return CreateListOnCSOMMode(sourceList, web, templateId, documentTemplateType, featureId)
        End Function

        Friend Function GetWebParts(ByVal serverRelativeUrl As String, ByVal web As SPWeb) As WebParts.WebPartDefinitionCollection
            Return GetWebPartsInPage(serverRelativeUrl, web)
        End Function

        Friend Function CloseAllWebPartsinPage(ByVal serverRelativeUrl As String, ByVal web As SPWeb) As Object
            Return CloseWebPartsInPage(serverRelativeUrl, web)
        End Function

        Friend Function GetListByID(ByVal web As SPWeb, ByVal listId As String) As List
            Return CSOMGetList(web, listId)
        End Function

        Friend Function GetFieldsXml(ByVal web As SPWeb) As XmlNode
            Return GetAvailableFieldsSchema(web)
        End Function

        Friend Function FetchRootWeb(ByVal webUrl As String) As Object
            Return GetRootWeb(webUrl)
        End Function

        Friend Sub CollectListInventory(ByVal request As ICollectInventoryRequest, ByVal web As SPWeb, ByVal librariesOnly As Boolean)
            CollectList(request, web, librariesOnly)
        End Sub

        Friend Sub CollectWebInventory(ByVal request As ICollectInventoryRequest, ByVal parentWeb As SPWeb)
            CollectSubWeb(request, parentWeb)
        End Sub

        Friend Function DeleteList(ByVal web As SPWeb, ByVal listName As String, ByVal listUrl As String) As Boolean
            Return CSOMDeleteList(web, listName, listUrl)
        End Function

        Friend Function GetRemoteWeb(ByVal url As String) As SPWeb
            Return GetWeb(url)
        End Function

        Friend Function ConnectWeb(ByVal url As String) As SPWeb
            Return GetWebWithUrl(url)
        End Function

        Friend Function RemoveItem(ByVal web As SPWeb, ByVal itemId As Integer, ByVal listId As Guid) As Boolean
            Return DeleteItem(web, itemId, listId)
        End Function

        Friend Function TurnOffVersioning(ByVal web As SPWeb, ByVal list As SPList) As Boolean
            Return DisableVersioning(web, list)
        End Function

        Friend Function TurnOnVersioning(ByVal web As SPWeb, ByVal list As SPList) As Boolean
            Return EnableVersioning(web, list)
        End Function

        Friend Function UpdateItemValues(ByVal web As SPWeb, ByVal list As SPList, ByVal itemId As Integer, ByVal values As NameValueCollection, ByVal timeZoneList As Dictionary(Of String, DateTimeKind), ByRef versionValue As String) As Boolean
            Return UpdateItemMetaData(web, list, itemId, values, timeZoneList, versionValue)
        End Function

        Friend Function EditItemFile(ByVal web As SPWeb, ByVal list As SPList, ByVal fileName As String, ByVal folder As String, ByVal values As NameValueCollection, ByVal timeZoneList As Dictionary(Of String, DateTimeKind), ByRef id As Integer, ByRef refUrl As String, ByRef title As String, ByRef uiVersionString As String) As Boolean
            Return Edit(web, list, fileName, folder, values, timeZoneList, id, refUrl, title, uiVersionString)
        End Function

        Friend Function BreakWebInheritance(ByVal web As SPWeb) As Boolean
            Return BreakInheritance(web)
        End Function

    End Class

End Namespace
