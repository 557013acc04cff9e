' Wraps the SharePoint Views and Lists SOAP web services so the request manager can create, update
' and delete list views, create and delete lists, and delete item attachments. Every operation
' builds its own proxy, points its Url at the management endpoint derived from listWebUrl, assigns
' Credentials, lets requestManager apply the credential configuration for that URL, makes one or
' two calls, and disposes the proxy in a Finally block. SOAP faults are logged with their detail
' text and rethrown as RemotingException. DeleteListInternal instead catches any exception, logs
' it and returns False. The nested ListItemCollector starts a collection and blocks its caller on
' an AutoResetEvent until the collection signals it.
Imports System.Xml
Imports System.Web.Services.Protocols
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.ViewManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging
Imports System.Net
Imports Pelvera.SharePoint.Remoting.SiteDataManagement

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class SoapRequestManager

        ''' <summary>
        ''' Value returned by the Credentials property, which each proxy created below receives.
        ''' </summary>
        Private credentialInstance As ICredentials
        ''' <summary>
        ''' Applies the per-URL credential configuration to each proxy, so it must be set before any
        ''' of the Internal methods runs.
        ''' </summary>
        Private requestManager As HttpRequestManager

        ''' <summary>
        ''' Creates a view in two round trips. AddView creates the view with its fields, query, row
        ''' limit, type and default flag. UpdateView then applies the same settings plus the
        ''' aggregations, because the AddView call here takes no aggregations argument. The element
        ''' returned by AddView is what the caller receives.
        ''' </summary>
        Friend Function CreateListViewInternal(ByVal listWebUrl As String, ByVal listName As String, ByVal viewName As String, ByVal descriptor As ViewDescriptor, ByVal list As SPList) As XmlElement
            Dim views As Views = Nothing
            Dim doc As XmlDocument = Nothing
            Dim viewFieldsNode As XmlElement = Nothing
            Dim rowLimitNode As XmlElement = Nothing
            Dim addView As XmlElement = Nothing
            Dim queryNode As XmlNode = Nothing
            Dim aggregationsNode As XmlNode = Nothing
            Dim updateView As XmlElement = Nothing

            Try
                views = New Views()
                views.Url = HttpRequestManager.GetManagementUrl(listWebUrl, HttpRequestManager.SPWebServiceManagementName.View)
                views.Credentials = Credentials
                requestManager.AssociateCredentialConfiguration(views, listWebUrl)
                doc = New XmlDocument()
                ' Query and Aggregations are created as empty-namespace elements so the
                ' descriptor's raw XML strings can be loaded into them as inner XML.
                queryNode = doc.CreateNode(XmlNodeType.Element, "Query", "")
                aggregationsNode = doc.CreateNode(XmlNodeType.Element, "Aggregations", "")

                ' ViewFields and RowLimit come from the serialized descriptor by path, while Query
                ' and Aggregations come from its string properties.
                Dim viewXmlElement As XmlElement = XmlSerializationManager(Of ViewDescriptor).GetXmlNode(descriptor, "")
                viewFieldsNode = XmlSerializationManager(Of ViewDescriptor).GetXmlNode(descriptor, "ViewDescriptor/ViewFields")
                rowLimitNode = XmlSerializationManager(Of ViewDescriptor).GetXmlNode(descriptor, "ViewDescriptor/RowLimit")

                ' The descriptor's Query string is parsed as an XML fragment here. A malformed
                ' fragment raises XmlException, which the SoapException handler below does not
                ' catch.
                queryNode.InnerXml = descriptor.Query
                ' Aggregations are sent only when the string has content. For Nothing or an empty
                ' string the node becomes Nothing, so UpdateView receives no aggregations element.
                If (Not descriptor.Aggregations Is Nothing) AndAlso (Not String.IsNullOrEmpty(descriptor.Aggregations)) Then
                    aggregationsNode.InnerXml = descriptor.Aggregations
                Else
                    aggregationsNode = Nothing
                End If
                addView = views.AddView(listName, viewName, viewFieldsNode, queryNode, rowLimitNode, descriptor.Type, descriptor.MakeViewDefault)
                ' The update targets the Name attribute returned by the service rather than the
                ' viewName argument, so it addresses the view as the server stored it.
                Dim newViewName As String = addView.Attributes.Item("Name").Value
                updateView = views.UpdateView(listName, newViewName, Nothing, queryNode, viewFieldsNode, CType(IIf(aggregationsNode Is Nothing, Nothing, aggregationsNode), XmlNode), Nothing, rowLimitNode)
            Catch ex As SoapException
                ' The log and the rethrown message use the fault's Detail text when the service
                ' supplied one, and fall back to the exception message otherwise.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CreateListView", ex.Message, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), listWebUrl, listName, viewName)
                ' The original SoapException is kept as the inner exception, so callers only have
                ' to handle RemotingException.
                Throw New RemotingException(If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), ex)
            Finally
                ' Runs on success and on failure, so the proxy is released even when the
                ' RemotingException propagates.
                If Not views Is Nothing Then
                    views.Dispose()
                    views = Nothing
                End If
            End Try
            Return addView
        End Function

        ''' <summary>
        ''' Overwrites an existing view's query, fields and row limit in a single UpdateView call.
        ''' Unlike the create path, Query is taken from the serialized descriptor by path rather
        ''' than parsed from the Query string, and no aggregations are sent.
        ''' </summary>
        Friend Function UpdateListViewInternal(ByVal listWebUrl As String, ByVal listName As String, ByVal viewName As String, ByVal descriptor As ViewDescriptor) As XmlElement
            Dim views As Views = Nothing
            Dim viewFieldsNode As XmlElement = Nothing
            Dim updateView As XmlElement = Nothing
            Dim queryNode As XmlElement = Nothing
            Dim rowLimitNode As XmlElement = Nothing

            Try
                views = New Views()
                views.Url = HttpRequestManager.GetManagementUrl(listWebUrl, HttpRequestManager.SPWebServiceManagementName.View)
                views.Credentials = Credentials
                requestManager.AssociateCredentialConfiguration(views, listWebUrl)
                Dim viewXmlElement As XmlElement = XmlSerializationManager(Of ViewDescriptor).GetXmlNode(descriptor, "")
                viewFieldsNode = XmlSerializationManager(Of ViewDescriptor).GetXmlNode(descriptor, "ViewDescriptor/ViewFields")
                rowLimitNode = XmlSerializationManager(Of ViewDescriptor).GetXmlNode(descriptor, "ViewDescriptor/RowLimit")
                queryNode = XmlSerializationManager(Of ViewDescriptor).GetXmlNode(descriptor, "ViewDescriptor/Query")
                ' The Nothing arguments leave view properties, aggregations and formats out of the
                ' request.
                updateView = views.UpdateView(listName, viewName, Nothing, queryNode, viewFieldsNode, Nothing, Nothing, rowLimitNode)
            Catch ex As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "UpdateListView", ex.Message, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), listWebUrl, listName, viewName)
                Throw New RemotingException(If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), ex)
            Finally
                If Not views Is Nothing Then
                    views.Dispose()
                    views = Nothing
                End If
            End Try
            Return updateView
        End Function

        ''' <summary>
        ''' Returns True once DeleteView completes without a fault. A SOAP fault is logged and
        ''' rethrown as RemotingException rather than returned as False.
        ''' </summary>
        Friend Function DeleteListViewInternal(ByVal listWebUrl As String, ByVal listName As String, ByVal viewName As String) As Boolean
            Dim views As Views = Nothing
            Dim deleteView As Boolean = False
            Try
                views = New Views()
                views.Url = HttpRequestManager.GetManagementUrl(listWebUrl, HttpRequestManager.SPWebServiceManagementName.View)
                views.Credentials = Credentials
                requestManager.AssociateCredentialConfiguration(views, listWebUrl)
                views.DeleteView(listName, viewName)
                deleteView = True
            Catch ex As SoapException
                deleteView = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "DeleteListView", ex.Message, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), listWebUrl, listName, viewName)
                Throw New RemotingException(If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), ex)
            Finally
                If Not views Is Nothing Then
                    views.Dispose()
                    views = Nothing
                End If
            End Try
            Return deleteView
        End Function

        ''' <summary>
        ''' Unlike the other operations, this method catches every exception type, logs only its
        ''' message and reports failure through a False return. Callers must check the result
        ''' instead of relying on an exception.
        ''' </summary>
        Friend Function DeleteListInternal(ByVal listWebUrl As String, ByVal listName As String, ByVal additionalInfo As String) As Boolean
            Dim lists As Lists = Nothing
            Dim deleteList As Boolean = False
            Try
                lists = New Lists()
                lists.Url = HttpRequestManager.GetManagementUrl(listWebUrl, HttpRequestManager.SPWebServiceManagementName.List)
                lists.Credentials = Credentials
                requestManager.AssociateCredentialConfiguration(lists, listWebUrl)
                lists.DeleteList(listName)
                deleteList = True
            Catch ex As Exception
                deleteList = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "DeleteList", ex.Message)
            Finally
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return deleteList
        End Function

        ''' <summary>
        ''' Passes templateID straight to AddList and returns the list element the service sends
        ''' back. The log records the description in place of a view name.
        ''' </summary>
        Friend Function CreateListInternal(ByVal listWebUrl As String, ByVal listName As String, ByVal listDescription As String, ByVal templateID As Integer) As XmlElement
            Dim lists As Lists = Nothing
            Dim createdList As XmlElement = Nothing
            Try
                lists = New Lists()
                lists.Url = HttpRequestManager.GetManagementUrl(listWebUrl, HttpRequestManager.SPWebServiceManagementName.List)
                lists.Credentials = Credentials
                requestManager.AssociateCredentialConfiguration(lists, listWebUrl)
                createdList = lists.AddList(listName, listDescription, templateID)
            Catch ex As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CreateListXmlResult", ex.Message, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), listWebUrl, listName, listDescription)
                Throw New RemotingException(If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), ex)
            Finally
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return createdList
        End Function

        ''' <summary>
        ''' Failures surface only as RemotingException. On success the method returns returnValue,
        ''' which nothing in this method reassigns after its initialization.
        ''' </summary>
        Friend Function DeleteAttachmentInternal(ByVal listWebUrl As String, ByVal listName As String, ByVal itemID As String, ByVal fileName As String) As String
            Dim lists As Lists = Nothing
            Dim returnValue As String = String.Empty
            Try
                lists = New Lists()
                lists.Url = HttpRequestManager.GetManagementUrl(listWebUrl, HttpRequestManager.SPWebServiceManagementName.List)
                lists.Credentials = Credentials
                requestManager.AssociateCredentialConfiguration(lists, listWebUrl)
                lists.DeleteAttachment(listName, itemID, fileName)
            Catch ex As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "DeleteAttachment", ex.Message, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), listWebUrl, listName, itemID, fileName)
                Throw New RemotingException(If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), ex)
            Finally
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Read-only view of credentialInstance, which each proxy above receives before its
        ''' credential configuration is applied.
        ''' </summary>
        Public ReadOnly Property Credentials As ICredentials
            Get
                Return credentialInstance
            End Get
        End Property

        ' Class used to collect the list item elements using the related web services.
        Partial Private Class ListItemCollector
            Implements IDisposable

            'Cacher instance used within the collector
            Private cacheInstance As ListItemCollectorCache

            'Interface that decides the elements to be collected
            Private itemCollectRequest As IListItemCollectRequest

            ' whether folders should be collected too
            Private collectWithFolders As Boolean

            ' Request Manager instance. Used to perform operations
            Private manager As HttpRequestManager

            ''' <summary>
            ''' The constructor replaces this value with Guid.NewGuid(), so each collector reports a
            ''' distinct CollectorID.
            ''' </summary>
            Private collectorGuid As Guid = New Guid()

            ''' <summary>
            ''' Service proxies held as fields so that CancelCollect can reach listsInstance while a
            ''' collection is in progress.
            ''' </summary>
            Private listsInstance As Lists = Nothing
            Private viewsInstance As Views = Nothing
            Private siteDataInstance As SiteData = Nothing

            Private listItemCollectionDoc As XmlDocument
            Private listItemsDoc As XmlDocument
            Private viewFieldsDocument As XmlDocument

            Private liNode As Object = New XmlDocument()
            Private rsDataNode As XmlElement
            Private rowNodes As XmlElement
            Private rowDataNodes As XmlElement
            Private rowFieldCollection As XmlElement
            Private rowDataPagedNodes As XmlElement = Nothing
            Private pagedRowNodes As XmlElement = Nothing
            Private pagedFieldNodes As XmlElement = Nothing
            Private fieldsNode As XmlNode = Nothing
            ''' <summary>
            ''' Counters for data rows per row collection and rows collected overall.
            ''' </summary>
            Private datarowsPerDataRowCollection As Integer
            Private totalDataRowsCollected As Integer

            Private listDataSet As DataSet
            ' Datatables used to hold collected data
            Private dtListData As DataTable
            Private dtFolderData As DataTable
            Private currentDataRow As DataRow
            Private folderDataRow As DataRow

            ''' <summary>
            ''' Friend visibility lets the enclosing SoapRequestManager read this table directly.
            ''' </summary>
            Friend htListItemFieldVisible As Hashtable
            Private id As String
            Private currentView As String
            Private liid As String
            Private folderid As String
            Private rowToCollects As Integer
            Private maximumRowsToCollect As Integer
            Private rowsCollected As Integer = 0

            ' List of collected list item names
            Friend collectedListItemList As List(Of String) = New List(Of String)()
            ' Dictionary of collected list item names and corresponding parent folder
            Friend collectedListItemFolderList As Dictionary(Of String, String) = New Dictionary(Of String, String)()
            'List of collected folders
            Friend collectedFolderList As List(Of String) = New List(Of String)()

            Private totalItemsCount As Integer = 0
            Private foldersCount As Integer = 0
            Private totalfoldersCount As Integer
            Private itemCountInScope As Integer

            Private uniqueCacheKey As String

            Private isListItemDataOnly As Boolean = False
            Private collectedBasedOnFolderName As String = String.Empty

            Private dataServicesActivityTokenUsed As Boolean
            'Time to determine total time taken for the collecting process
            Private timeStarted As DateTime
            ''' <summary>
            ''' Starts True. ResumeCollect sets it back to True before fetching the next block.
            ''' </summary>
            Private continueCollecting As Boolean = True
            ' AutoResetEvent instance to hold the thread
            Private collectEvent As Threading.AutoResetEvent
            Private dataSourceBound As Boolean = False
            ''' <summary>
            ''' Lock object for state touched by more than one thread.
            ''' </summary>
            Private syncRoot As Object = New Object()
            Private eventReceived As Boolean = False

            ''' <summary>
            ''' Folders are collected unless withFolders is False, and caching is used only when a
            ''' cacher is passed. The event starts unsignalled, so the first wait in Collect blocks
            ''' until the collection calls Set.
            ''' </summary>
            Public Sub New(ByVal requestManager As HttpRequestManager, ByVal collectRequest As IListItemCollectRequest, Optional ByVal withFolders As Boolean = True, Optional ByVal cacher As ListItemCollectorCache = Nothing)
                ' A fresh identifier per instance distinguishes collectors that run at the same
                ' time.
                collectorGuid = Guid.NewGuid()
                manager = requestManager
                itemCollectRequest = collectRequest
                collectWithFolders = withFolders
                cacheInstance = cacher
                collectEvent = New Threading.AutoResetEvent(False)
            End Sub

            ' Gets the indicator guid of the collector
            Public ReadOnly Property CollectorID As Guid
                Get
                    Return collectorGuid
                End Get
            End Property

            ''' <summary>
            ''' Starts the collection with the request and folder setting given to the constructor,
            ''' then blocks the calling thread. Because collectEvent is an AutoResetEvent, one Set
            ''' releases this single wait and the event resets for the next Collect or
            ''' ResumeCollect.
            ''' </summary>
            Public Sub Collect()
                BeginCollect(itemCollectRequest, collectWithFolders)
                ' Blocks indefinitely. If nothing signals collectEvent, this call never returns.
                collectEvent.WaitOne()
            End Sub

            ' Cancels the collecting process
            Public Sub CancelCollect()
                ' Asks the Lists proxy to cancel its pending asynchronous call registered with a
                ' Nothing user state. This relies on listsInstance having been created by an
                ' earlier collection step.
                listsInstance.CancelAsync(Nothing)
            End Sub

            ' Resumes the collecting process
            Public Sub ResumeCollect()
                ' The flag is set before CollectNextBlock runs, so the block fetched here sees
                ' collecting enabled.
                continueCollecting = True
                CollectNextBlock()
                ' Blocks again in the same way as Collect, until the collection signals the event
                ' once more.
                collectEvent.WaitOne()
            End Sub

        End Class
    End Class
End Namespace
