' The SOAP request manager under the names and argument lists its callers use. Each member hands
' on to the implementation that the SoapRequestManager files hold under another name.
Imports System.Text
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.AreaManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.Search

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class SoapRequestManager

        Friend Sub CollectSubAreas(ByVal request As IAreaCollectRequest)
            GatherAreas(request)
        End Sub

        Friend Sub CollectSubWebs(ByVal request As IWebCollectRequest)
            GatherWebs(request)
        End Sub

        Friend Sub CollectLists(ByVal request As IListCollectRequest, ByVal collectExtended As Boolean, ByVal outputFilePath As String)
            GatherLists(request, collectExtended, outputFilePath)
        End Sub

        Friend Sub CollectListsBySearchQuery(ByVal request As IListCollectQueryRequest)
            GatherListsByQuery(request)
        End Sub

        Friend Sub CollectFileVerisions(ByVal request As IVersionCollectRequest)
            CollectFileVersions(request)
        End Sub

        Friend Sub CollectFolderVersions(ByVal request As IVersionCollectRequest)
            CollectVersionForFolder(request)
        End Sub

        Friend Sub CollectFields(ByVal request As IFieldCollectRequest)
            CollectField(request)
        End Sub

        Friend Sub CollectFieldsWithRawResult(ByVal request As IFieldCollectRequest)
            CollectFieldEx(request)
        End Sub

        Friend Sub CollectRoleDefinitions(ByVal request As IRoleDefinitionCollectRequest)
            CollectRoleDefinition(request)
        End Sub

        Friend Sub CollectMembers(ByVal request As IMemberCollectRequest, ByVal includeGroups As Boolean)
            GatherMembers(request, includeGroups)
        End Sub

        Friend Sub CollectPrincipals(ByVal request As IPrincipalCollectRequest)
            GatherPrincipals(request)
        End Sub

        Friend Sub CollectSearchResults(ByVal request As ISearchCollectRequest, ByVal collectAll As Boolean)
            CollectSearchResult(request, collectAll)
        End Sub

        Friend Sub CancelRequest()
            CancelCollect()
        End Sub

        Friend Function SuspendRequest() As Guid
            Return SuspendCollect()
        End Function

        Friend Sub ResumeRequest(ByVal collectorID As Guid)
            ResumeCollect(collectorID)
        End Sub

        Friend Function FetchAreaId(ByVal areaService As AreaService, ByVal applyToAreaId As Guid, ByVal selectedAreaUrl As String) As Guid
            Return FetchArea(areaService, applyToAreaId, selectedAreaUrl)
        End Function

        Friend Function CollectListItemFieldValue(ByVal webUrl As String, ByVal listID As Guid, ByVal itemID As Integer, ByVal fieldName As String) As XmlElement
            Return GetListItemVersionsXmlResult(webUrl, listID, itemID, fieldName)
        End Function

        Friend Function GetSPListItemVersionsXmlResult(ByVal webUrl As String, ByVal listID As Guid, ByVal itemID As Integer, ByVal viewFields As String) As XmlElement
            Return GetListItemVersionsXmlResult(webUrl, listID, itemID, viewFields)
        End Function

        Friend Function FetchListXml(ByVal url As String, ByVal listId As Guid, ByVal listTitle As String, ByVal retry As Boolean) As XmlElement
            Return GetListXmlResult(url, listId, listTitle, retry)
        End Function

        Friend Function CollectFieldWithListId(ByVal url As String, ByVal listId As Guid, ByVal listTitle As String, ByVal retry As Boolean) As XmlElement
            Return GetListXmlResult(url, listId, listTitle, retry)
        End Function

        Friend Function CreateSiteContentTypeWithoutTargetName(ByVal webUrl As String, ByVal contentTypeId As String, ByVal descriptor As ContentTypeMethodDescriptor) As String
            Return CreateSiteContentType(webUrl, contentTypeId, descriptor)
        End Function

        Friend Function CreateSiteContentTypes(ByVal webUrl As String, ByVal listGuid As String, ByVal contentTypeId As String, ByVal newContentType As Boolean, ByVal descriptor As ContentTypeMethodDescriptor) As String
            Return CreateListContentType(webUrl, listGuid, contentTypeId, newContentType, descriptor)
        End Function

        Friend Sub GetSiteContentTypesforList(ByVal web As SPWeb, ByRef ctXml As StringBuilder, ByRef contentTypes As ArrayList)
            GetWebContentTypes(web, ctXml, contentTypes)
        End Sub

        Friend Sub GetSiteContentTypes(ByVal web As SPWeb, ByVal listName As String, ByRef contentTypes As ArrayList)
            GetListContentTypes(web, listName, contentTypes)
        End Sub

        Friend Function UpdateCustomizedListViewOrColumn(ByVal webUrl As String, ByVal fieldXml As String, ByVal listId As String) As Boolean
            Return UpdateField(webUrl, fieldXml, listId)
        End Function

        Friend Function AddFieldResources(ByVal webUrl As String, ByVal listGuid As String, ByVal listVersion As String, ByVal descriptor As MethodDescriptor) As ListResultSchema
            Return CreateListColumns(webUrl, listGuid, listVersion, descriptor)
        End Function

        Friend Function AddFieldUpdateResources(ByVal webUrl As String, ByVal listGuid As String, ByVal listVersion As String, ByVal descriptor As FieldUpdateMethodDescriptor) As ListResultSchema
            Return UpdateListColumns(webUrl, listGuid, listVersion, descriptor)
        End Function

        Friend Function UpdateListItems(ByVal webUrl As String, ByVal folderPath As String, ByVal listGuid As String, ByVal listVersion As String, ByVal listItem As XMethodListItem) As XmlElement
            Return UpdateListItem(webUrl, folderPath, listGuid, listVersion, listItem)
        End Function

        Friend Function LoadItemProperites(ByVal url As String, ByVal listName As String, ByVal itemKey As String, ByVal byItemId As Boolean, ByRef itemNode As XmlNode) As Boolean
            Return LoadMetadata(url, listName, itemKey, byItemId, itemNode)
        End Function

        Friend Function LoadItemProperites(ByVal url As String, ByVal itemUrl As String, ByRef fieldValues As Hashtable) As Boolean
            Return LoadMetadata(url, itemUrl, fieldValues)
        End Function

        Friend Function GetListItem(ByVal url As String, ByVal listName As String, ByVal itemKey As String, ByVal byItemId As Boolean, ByRef itemNode As XmlNode) As Boolean
            Return LoadMetadata(url, listName, itemKey, byItemId, itemNode)
        End Function

        Friend Function RenameFileFolderItem(ByVal webUrl As String, ByVal newName As String, ByVal itemId As String, ByVal listId As String) As Boolean
            Return Rename(webUrl, newName, itemId, listId)
        End Function

        Friend Function RenameFolder(ByVal webUrl As String, ByVal newName As String, ByVal itemId As String, ByVal listId As String) As Boolean
            Return Rename(webUrl, newName, itemId, listId)
        End Function

        Friend Sub WebAddGroup(ByVal webUrl As String, ByVal groupInfo As XGroupAdd)
            AddGroup(webUrl, groupInfo)
        End Sub

        Friend Function CollectAssociatePermissions(ByVal webUrl As String, ByVal listName As String) As XmlNode
            Return GetPermissionCollectionForList(webUrl, listName)
        End Function

        Friend Sub UpdateContentDatabase()
            ResetListXmlResultCache()
        End Sub

        Friend Function GetViewDetail(ByVal url As String, ByVal listId As Guid, ByVal viewId As Guid) As Object
            Return GetViewXmlResult(url, listId, viewId)
        End Function

        Friend Function ChangeView(ByVal webUrl As String, ByVal listName As String, ByVal viewName As String, ByVal descriptor As ViewDescriptor) As XmlElement
            Return UpdateListViewInternal(webUrl, listName, viewName, descriptor)
        End Function

        Friend Function DeleteView(ByVal webUrl As String, ByVal listName As String, ByVal viewName As String) As Boolean
            Return DeleteListViewInternal(webUrl, listName, viewName)
        End Function

        Friend Function AddView(ByVal webUrl As String, ByVal listName As String, ByVal viewName As String, ByVal descriptor As ViewDescriptor, ByVal list As SPList) As XmlElement
            Return CreateListViewInternal(webUrl, listName, viewName, descriptor, list)
        End Function

        Friend Function CreateList(ByVal webUrl As String, ByVal listName As String, ByVal listDescription As String, ByVal templateID As Integer) As XmlElement
            Return CreateListInternal(webUrl, listName, listDescription, templateID)
        End Function

        Friend Function DeleteList(ByVal webUrl As String, ByVal listName As String, ByVal additionalInfo As String) As Boolean
            Return DeleteListInternal(webUrl, listName, additionalInfo)
        End Function

        Friend Function GetFieldsCollection(ByVal webUrl As String) As XmlElement
            Return GetWebColumns(webUrl)
        End Function

        Friend Function GetRoleDefinitionsXml(ByVal webUrl As String, ByVal web As SPWeb) As XmlNode
            Return GetRoleCollection(webUrl, web)
        End Function

        Friend Sub CollectListInventory(ByVal request As ICollectInventoryRequest, ByVal collectExtended As Boolean, ByVal web As SPWeb, ByVal librariesOnly As Boolean, ByVal outputFilePath As String)
            GatherLists(request, collectExtended, web, librariesOnly, outputFilePath)
        End Sub

        Friend Sub CollectWebInventory(ByVal request As ICollectInventoryRequest)
            GatherWebs(request)
        End Sub

        Friend Function ConnectSearchService(ByVal request As IServiceRequest) As IService
            Return GetSearchService(request)
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class SoapRequestManager

        Partial Private Class SearchListItemCollector

            Private Sub enterprisesearchService_QueryCompleted(ByVal sender As Object, ByVal e As EnterpriseSearchManagement.QueryCompletedEventArgs)
                CollectEnterpriseSearchResultCompleted(sender, e)
            End Sub

            Private Sub standardSearchService_QueryCompleted(ByVal sender As Object, ByVal e As StandardSearchManagement.QueryCompletedEventArgs)
                CollectStandardSearchResultCompleted(sender, e)
            End Sub

            Private Sub RequestNextSearchResults()
                SendNextSearchResultRequest()
            End Sub

            Private Sub RequestNextStandardResults()
                SendNextStandardSearchResultRequest()
            End Sub

            Private Sub RestartCollect(ByVal request As ISearchCollectRequest)
                DoCollect(request)
            End Sub

        End Class

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class SoapRequestManager

        Partial Private Class ListItemCollector

            ''' <summary>State of one list item collection: the request and the collector serving it.</summary>
            Private NotInheritable Class ItemCollectState
                Friend ItemRequest As IListItemCollectRequest
                Friend OwnerCollector As ListItemCollector

                ''' <summary>Keeps the schema of this collection in the collector's cache for the next request on the list.</summary>
                Friend Sub StoreInCache()
                    Dim cache As ListItemCollectorCache = OwnerCollector._collectorCache
                    cache.CachedUrl = ItemRequest.Url
                    cache.CachedListGuid = ItemRequest.ListGuid
                    cache.CachedFieldTypes = OwnerCollector._fieldTypes
                    cache.CachedFolders = OwnerCollector._lookupFields
                    cache.CachedItems = OwnerCollector.FieldBatches
                End Sub
            End Class

            Private Sub BeginCollect(ByVal request As IListItemCollectRequest, ByVal withFolders As Boolean)
                CollectListItem(request, withFolders)
            End Sub

            Private Sub CollectNextBlock()
                SendCollectListItemRequest()
            End Sub

            Private Sub adr(ByVal sender As Object, ByVal e As ListManagement.GetListItemsCompletedEventArgs)
                If e.Error Is Nothing AndAlso Not e.Cancelled Then
                    resultXmlDoc = New Xml.XmlDocument()
                    resultXmlDoc.AppendChild(resultXmlDoc.ImportNode(e.Result, True))
                End If
                CollectListItemCompleted()
            End Sub

        End Class

        Private Partial Class ListItemCollectorCache

            Friend Function MatchesRequest(ByVal request As IListItemCollectRequest, ByVal viewFieldsNode As Xml.XmlElement) As Boolean
                Return MatchCache(request, viewFieldsNode)
            End Function

            Friend ReadOnly Property FieldMap() As Hashtable
                Get
                    Return CachedFieldTypes
                End Get
            End Property

            Friend ReadOnly Property LookupFields() As List(Of String)
                Get
                    Return CachedFolders
                End Get
            End Property

            Friend ReadOnly Property FieldBatches() As List(Of String)
                Get
                    Return CachedItems
                End Get
            End Property

        End Class

    End Class

End Namespace
