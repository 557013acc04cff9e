' Prepares and starts a paged read of list items through the SharePoint Lists web service for one
' collect request. CollectListItem chooses the view fields to ask for, which come from the caller,
' a stored view or a fixed default set. It reads the list schema to map each requested field to
' its type, picks out lookup fields, and turns the fields into one or more ViewFields batches. It
' then builds the Query and QueryOptions elements and calls SendCollectListItemRequest, which puts
' batch _nextBatchIndex into the ViewFields element and starts an asynchronous GetListItems call
' whose completion is routed to adr. The two methods work through the collector's shared fields,
' so CollectListItem must run before any send. An attached ListItemCollectorCache can supply the
' field map, lookup list and batches instead of a fresh schema scan.
Imports System.Xml
Imports System.Threading
Imports System.Text
Imports System.Web.Services.Protocols
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class SoapRequestManager
#Region "ListItemCollector"
        Partial Private Class ListItemCollector
            Implements IDisposable
            ''' <summary>
            ''' When _collectorCache is set, this collector may take over its field map (FieldMap), lookup list (LookupFields)
            ''' and field batches (FieldBatches) instead of reading the list schema itself.
            ''' </summary>
            Private _collectorCache As SoapRequestManager.ListItemCollectorCache

            ''' <summary>
            ''' The send path takes ListGuid and ViewGuid from this request. CollectListItem reads
            ''' most values from its own request argument, but it takes the view GUID that decides
            ''' the Scope option from this field.
            ''' </summary>
            Private _collectRequest As IListItemCollectRequest
            Private _requestManager As HttpRequestManager
            Private _listsService As ListManagement.Lists
            Private _viewsService As ViewManagement.Views

            ''' <summary>
            ''' Owner document of the Query and QueryOptions elements, and of ViewFields when that
            ''' element is not taken from a stored view. These elements are passed to
            ''' GetListItemsAsync.
            ''' </summary>
            Private _queryDocument As XmlDocument
            Private _resultDocument As XmlDocument
            Private _resultItemsDocument As XmlDocument
            Private _viewFieldsDocument As Object

            Private _queryOptionsNode As XmlElement
            Private _resultItemsNode As XmlElement
            Private _queryNode As XmlElement
            Private _viewFieldsNode As XmlElement
            Private _regionalSettingsNode As XmlElement
            Private _serverSettingsNode As XmlElement
            ''' <summary>
            ''' _viewFieldsNode is overwritten with a batch on every send, so this copy keeps the
            ''' field list as it was first resolved.
            ''' </summary>
            Private _viewFieldsCopy As XmlNode
            Private _localeId As Integer
            Private _timeZoneId As Integer
            Private _metadataSet As DataSet
            Private _fieldsTable As DataTable
            Private _metadataPropertiesTable As DataTable
            Private _fieldRow As DataRow
            ''' <summary>
            ''' Maps internal name to type string, only for schema fields that match a requested
            ''' view field. A second match on the same name throws in Hashtable.Add, and the error
            ''' is logged.
            ''' </summary>
            Friend _fieldTypes As Hashtable
            ''' <summary>
            ''' Starts as the request's RelativeUrl and falls back to the list root folder when that
            ''' is empty. It is then made site-relative and sent, escaped, inside the Folder option.
            ''' </summary>
            Private _folderUrl As String
            Private _serverRelativeUrl As String
            Private _rootFolder As String
            Private adb As Integer
            ''' <summary>
            ''' Reset to zero when a collection starts and written to the log when a send fails.
            ''' </summary>
            Private _collectedItemCount As Integer
            Private _lookupFieldCount As Integer
            ''' <summary>
            ''' Names of lookup fields and deductible-type fields, in list schema order because the
            ''' outer loop walks the schema fields. Their count decides whether batching is used.
            ''' </summary>
            Friend _lookupFields As List(Of String)
            ''' <summary>
            ''' Maps a Self lookup field to the field named in its FieldRef attribute, so the
            ''' batching loop can place both in the same batch.
            ''' </summary>
            Friend _selfLookupFieldRefs As Dictionary(Of String, String)
            ''' <summary>
            ''' One ViewFields inner XML string per request. SendCollectListItemRequest sends entry
            ''' _nextBatchIndex.
            ''' </summary>
            Friend FieldBatches As List(Of String)

            ''' <summary>
            ''' _nextBatchIndex is the index of the next batch to send. _batchCount holds the batch count.
            ''' </summary>
            Private _nextBatchIndex As Integer
            Private _batchCount As Integer
            Private _serverTemplate As Integer

            Private _baseType As Integer
            ''' <summary>
            ''' Absolute list URL built from the request URL and the root folder. If building it
            ''' throws, the error is logged and preparation continues.
            ''' </summary>
            Private _listUrl As String
            Private _extraQueryOptions As String

            ''' <summary>
            ''' Cleared whenever a send attempt fails inside SendCollectListItemRequest.
            ''' </summary>
            Private _requestPending As Boolean
            Private _collectStartTime As DateTime

            ''' <summary>
            ''' Runs the whole preparation in one pass and ends by sending the first batch. A
            ''' failure in the main block is logged, followed by a 10-second pause and a
            ''' RemotingException that carries the URL, relative URL, folder and query XML.
            ''' </summary>
            Private Sub CollectListItem(ByVal request As IListItemCollectRequest, Optional ByVal flag As Boolean = True)
                Dim rowLookupFieldRef As String
                Dim schemaLookupFieldRef As String
                Dim collectState As New ItemCollectState
                collectState.ItemRequest = request
                collectState.OwnerCollector = Me
                Dim reuseParentSchema As Boolean
                reuseParentSchema = False
                ' The query document, result documents and ResultItems element are recreated on
                ' every call, so each collection starts from fresh containers.
                Me._queryDocument = New XmlDocument
                Me._queryOptionsNode = _queryDocument.CreateElement("QueryOptions")
                Me._resultDocument = New XmlDocument
                Me._resultItemsDocument = New XmlDocument
                Me._resultItemsDocument.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & "<ResultItems/>")
                Me._resultItemsNode = Me._resultItemsDocument.CreateElement("ResultItems")
                ' The start time is taken before the request's OnPrepareCollect hook runs. That
                ' hook is outside the Try, so an exception from it propagates without the logging
                ' and pause below.
                _collectStartTime = DateTime.Now
                _folderUrl = collectState.ItemRequest.RelativeUrl
                collectState.ItemRequest.OnPrepareCollect()
                Try
                    Me._queryNode = _queryDocument.CreateElement("Query")
                    _queryNode.InnerXml = "all"
                    _extraQueryOptions = ""
                    Me._viewFieldsNode = Nothing
                    If collectState.ItemRequest.ViewQuery IsNot Nothing Then
                        Try
                            ' With no query text the Query holds "all". For RawXml results it
                            ' becomes a filter on DocIcon equal to an empty Text value instead.
                            If collectState.ItemRequest.ViewQuery.Query Is Nothing OrElse collectState.ItemRequest.ViewQuery.Query.Trim() = String.Empty Then
                                _queryNode.InnerXml = "all"
                                If collectState.ItemRequest.CollectResultType = RequestResultType.RawXml Then
                                    _queryNode.InnerXml = "<Where><Eq><FieldRef Name='DocIcon'/><Value Type='Text'></Value></Eq></Where>"
                                End If
                            Else
                                _queryNode.InnerXml = collectState.ItemRequest.ViewQuery.Query
                            End If
                            If Not String.IsNullOrWhiteSpace(collectState.ItemRequest.ViewQuery.ViewFields) Then
                                ' The caller's fields are loaded twice. _viewFieldsNode is the element that
                                ' gets sent, and _viewFieldsCopy is a copy built through _viewFieldsDocument.
                                Me._viewFieldsCopy = Me._viewFieldsDocument.CreateNode(XmlNodeType.Element, "ViewFields", "")
                                _viewFieldsCopy.InnerXml = collectState.ItemRequest.ViewQuery.ViewFields
                                Me._viewFieldsNode = Me._queryDocument.CreateElement("ViewFields")
                                Me._viewFieldsNode.InnerXml = collectState.ItemRequest.ViewQuery.ViewFields
                            End If
                            ' _extraQueryOptions collects option fragments. They go into QueryOptions after the
                            ' Folder element.
                            If collectState.ItemRequest.ViewQuery.DatesInUTC Then
                                _extraQueryOptions = _extraQueryOptions & "<DateInUtc>TRUE</DateInUtc>"
                            End If
                            ' Scope is only set when _collectRequest has no view GUID.
                            If Me._collectRequest.ViewGuid.Equals(Guid.Empty) Then
                                If collectState.ItemRequest.ViewQuery.RecursiveScope Then
                                    _extraQueryOptions = _extraQueryOptions & "<ViewAttributes Scope=""Recursive"" />"
                                Else
                                    _extraQueryOptions = _extraQueryOptions & "<ViewAttributes Scope=""Default"" />"
                                End If
                            End If
                            ' Whenever ViewQuery is present, IncludeMandatoryColumns is written
                            ' explicitly, as either TRUE or FALSE.
                            If collectState.ItemRequest.ViewQuery.IncludeMandatoryColumns Then
                                _extraQueryOptions = _extraQueryOptions & "<IncludeMandatoryColumns>TRUE</IncludeMandatoryColumns>"
                            Else
                                _extraQueryOptions = _extraQueryOptions & "<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns>"
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemCollector", "CollectListItem", "Preparing query, viewfields and viewattributes ", ex.Message)
                        End Try
                    End If
                    ' Second source of view fields: when the caller gave none and a view GUID is
                    ' set, the stored view's ViewFields element is fetched from the Views service
                    ' and cloned into _viewFieldsCopy.
                    If Me._viewFieldsNode Is Nothing AndAlso Not collectState.ItemRequest.ViewGuid.Equals(Guid.Empty) Then
                        Try
                            Me._viewsService = New ViewManagement.Views()
                            _viewsService.Url = HttpRequestManager.GetManagementUrl(collectState.ItemRequest.Url, HttpRequestManager.SPWebServiceManagementName.View)
                            _viewsService.Credentials = Me._requestManager.Credentials
                            Me._requestManager.AssociateCredentialConfiguration(_viewsService, collectState.ItemRequest.Url)
                            ' The ("ViewFields") indexer selects the child element of that name
                            ' from the view node returned by GetView.
                            _viewFieldsNode = _viewsService.GetView(collectState.ItemRequest.ListGuid.ToString(), collectState.ItemRequest.ViewGuid.ToString())("ViewFields")
                            _viewFieldsCopy = _viewFieldsNode.CloneNode(True)
                        Catch exWebErr As SoapException
                            _viewFieldsNode = Nothing
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemCollector", "CollectListItem", "Collecting view", If(exWebErr.Detail IsNot Nothing, exWebErr.Detail.InnerText, exWebErr.Message))
                        Finally
                            If Me._viewsService IsNot Nothing Then
                                Me._viewsService.Dispose()
                                Me._viewsService = Nothing
                            End If
                        End Try
                    End If
                    ' Last fallback: seven fixed fields (ID, FSObjType, DocIcon, Created,
                    ' Modified, Author, Editor) when neither the caller nor a view supplied any.
                    If Me._viewFieldsNode Is Nothing Then
                        Me._viewFieldsNode = _queryDocument.CreateElement("ViewFields")
                        Me._viewFieldsNode.InnerXml = "<FieldRef Name='ID'/>" & "<FieldRef Name='FSObjType'/>" & "<FieldRef Name='DocIcon'/>" & "<FieldRef Name='Created'/>" & "<FieldRef Name='Modified'/>" & "<FieldRef Name='Author'/>" & "<FieldRef Name='Editor'/>"
                        Me._viewFieldsCopy = Me._viewFieldsDocument.CreateNode(XmlNodeType.Element, "ViewFields", "")
                        Me._viewFieldsCopy.InnerXml = Me._viewFieldsNode.InnerXml
                    End If
                    Try
                        ' This Lists client stays in _listsService. Its completion event is wired
                        ' below, and it carries every later GetListItemsAsync call.
                        Me._listsService = New ListManagement.Lists()
                        _listsService.Url = HttpRequestManager.GetManagementUrl(collectState.ItemRequest.Url, HttpRequestManager.SPWebServiceManagementName.List)
                        _listsService.Credentials = Me._requestManager.Credentials
                        _requestManager.AssociateCredentialConfiguration(_listsService, collectState.ItemRequest.Url)
                        Dim listElement As XmlElement
                        ' The list element supplies RootFolder, ServerTemplate, BaseType, Fields,
                        ' RegionalSettings and ServerSettings. A missing attribute makes its
                        ' lookup throw, which ends preparation through the outer handler.
                        listElement = Me._requestManager.Soap.FetchListXml(collectState.ItemRequest.Url, collectState.ItemRequest.ListGuid, "", False)
                        Me._rootFolder = listElement.Attributes("RootFolder").Value
                        Me._serverTemplate = CInt(listElement.Attributes("ServerTemplate").Value)
                        Me._baseType = CInt(listElement.Attributes("BaseType").Value)
                        If collectState.ItemRequest.RelativeUrl = String.Empty Then
                            _folderUrl = _rootFolder
                        End If
                        ' DataRow results always get a full schema scan and two tables:
                        ' MetadataSchema, with one row per matched field, and MetadataProperties,
                        ' with one column per matched field named by its internal name.
                        If collectState.ItemRequest.CollectResultType = RequestResultType.DataRow Then
                            Me._fieldTypes = New Hashtable()
                            Me._fieldsTable = New DataTable("MetadataSchema")
                            Me._fieldsTable.Columns.Add("InternalName")
                            Me._fieldsTable.Columns.Add("DisplayName")
                            Me._fieldsTable.Columns.Add("Type")
                            Me._metadataPropertiesTable = New DataTable("MetadataProperties")
                            Dim fieldsElement As XmlElement
                            fieldsElement = listElement("Fields")
                            ' Each schema field is compared with each view field by name, ignoring
                            ' case and surrounding spaces. The recorded fields therefore follow
                            ' schema order, not view order.
                            For Each fieldElement As XmlElement In fieldsElement.ChildNodes
                                For Each viewField As XmlElement In _viewFieldsNode
                                    Dim internalName As String
                                    internalName = fieldElement.Attributes("Name").Value
                                    Try
                                        If String.Equals(viewField.Attributes("Name").Value.Trim(), internalName.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                                            Dim displayName As String
                                            displayName = fieldElement.Attributes("DisplayName").Value
                                            rowLookupFieldRef = Nothing
                                            Dim fieldType As String
                                            fieldType = fieldElement.Attributes("Type").Value
                                            Dim isLookup, hasFieldRef As Boolean
                                            isLookup = fieldElement.HasAttribute("List")
                                            hasFieldRef = fieldElement.HasAttribute("FieldRef")
                                            ' A field counts as a Self lookup only when it has
                                            ' both List and FieldRef attributes and List equals
                                            ' "Self", ignoring case. In that case
                                            ' rowLookupFieldRef takes the FieldRef value.
                                            If hasFieldRef AndAlso isLookup AndAlso fieldElement.Attributes("List") IsNot Nothing AndAlso String.Equals(fieldElement.Attributes("List").Value, "Self", StringComparison.InvariantCultureIgnoreCase) Then
                                                If fieldElement.Attributes("FieldRef") IsNot Nothing Then
                                                    rowLookupFieldRef = fieldElement.Attributes("FieldRef").Value
                                                Else
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.ListItemCollector", "CollectListItem", internalName, "The Self lookup field doesn't have the FieldRef value.")
                                                End If
                                            End If
                                            ' The schema row is added before _fieldTypes.Add and
                                            ' Columns.Add. If either throws, for example on a
                                            ' field listed twice, the row remains without a column
                                            ' and the count check below reports the mismatch.
                                            Me._fieldRow = Me._fieldsTable.NewRow()
                                            Me._fieldRow("InternalName") = internalName
                                            Me._fieldRow("DisplayName") = displayName
                                            Me._fieldRow("Type") = fieldType
                                            Me._fieldsTable.Rows.Add(Me._fieldRow)
                                            Me._fieldTypes.Add(internalName, fieldType)
                                            Me._metadataPropertiesTable.Columns.Add(internalName)
                                            ' A field joins _lookupFields when it has a List
                                            ' attribute or when IsSupportedDeductFields accepts
                                            ' its type. Only Self lookups with a non-empty
                                            ' FieldRef also go into _selfLookupFieldRefs.
                                            If isLookup OrElse HttpRequestManager.IsSupportedDeductFields(fieldType) Then
                                                Me._lookupFields.Add(internalName)
                                                If hasFieldRef AndAlso Not String.IsNullOrEmpty(rowLookupFieldRef) Then
                                                    Me._selfLookupFieldRefs.Add(internalName, rowLookupFieldRef)
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' An error on one schema and view field pair is logged,
                                        ' and the scan continues with the next pair.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItem", "Schema generation-DataRow", ex.Message)
                                    End Try
                                Next
                            Next
                        ElseIf Me._collectorCache Is Nothing OrElse Not Me._collectorCache.MatchesRequest(collectState.ItemRequest, _viewFieldsNode) Then
                            _fieldTypes = New Hashtable()
                            Dim fieldsElement As XmlElement
                            fieldsElement = listElement("Fields")
                            For Each fieldElement As XmlElement In fieldsElement.ChildNodes
                                For Each viewField As XmlElement In _viewFieldsNode
                                    Try
                                        Dim internalName As String
                                        ' Unlike the DataRow branch, this branch trims the
                                        ' internal name before it becomes a _fieldTypes key.
                                        internalName = fieldElement.Attributes("Name").Value.Trim()
                                        schemaLookupFieldRef = Nothing
                                        If String.Equals(viewField.Attributes("Name").Value.Trim(), internalName, StringComparison.InvariantCultureIgnoreCase) Then
                                            Dim fieldType As String
                                            fieldType = fieldElement.Attributes("Type").Value
                                            Dim isLookup, hasFieldRef As Boolean
                                            isLookup = fieldElement.HasAttribute("List")
                                            hasFieldRef = fieldElement.HasAttribute("FieldRef")
                                            If hasFieldRef AndAlso isLookup AndAlso fieldElement.Attributes("List") IsNot Nothing AndAlso String.Equals(fieldElement.Attributes("List").Value, "Self", StringComparison.InvariantCultureIgnoreCase) Then
                                                If fieldElement.Attributes("FieldRef") IsNot Nothing Then
                                                    schemaLookupFieldRef = fieldElement.Attributes("FieldRef").Value
                                                Else
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.ListItemCollector", "CollectListItem", internalName, "The Self lookup field doesn't have the FieldRef value.")
                                                End If
                                            End If
                                            _fieldTypes.Add(internalName, fieldType)
                                            If isLookup OrElse HttpRequestManager.IsSupportedDeductFields(fieldType) Then
                                                Me._lookupFields.Add(internalName)
                                                If hasFieldRef AndAlso Not String.IsNullOrEmpty(schemaLookupFieldRef) Then
                                                    Me._selfLookupFieldRefs.Add(internalName, schemaLookupFieldRef)
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItem", "Schema generation", ex.Message)
                                    End Try
                                Next
                            Next
                        Else
                            ' Only the field map and lookup list come from the cache here. Because
                            ' reuseParentSchema is set, the batches are also taken from the cache
                            ' further down.
                            Me._fieldTypes = Me._collectorCache.FieldMap
                            Me._lookupFields = Me._collectorCache.LookupFields
                            reuseParentSchema = True
                        End If
                        ' Every schema row must have a matching MetadataProperties column. On a
                        ' mismatch no batches are built and _nextBatchIndex and _batchCount are left unchanged.
                        If collectState.ItemRequest.CollectResultType = RequestResultType.DataRow AndAlso Me._metadataPropertiesTable.Columns.Count <> Me._fieldsTable.Rows.Count Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemCollector", "CollectListItem", "An unexpected error seems to be occurred since there was a mismatch in schema and view fields detection")
                        Else
                            Dim otherFields As New StringBuilder
                            Me._lookupFieldCount = Me._lookupFields.Count
                            ' Batches are built from this collector's own scan in every case
                            ' except cache reuse, and cache reuse only happens for non-DataRow
                            ' requests.
                            If Me._collectorCache Is Nothing OrElse collectState.ItemRequest.CollectResultType = RequestResultType.DataRow OrElse Not reuseParentSchema Then
                                ' Batching applies only when the lookup count exceeds
                                ' ListViewLookupThreshold. Otherwise every matched field, lookups
                                ' included, goes into a single batch.
                                If Me._lookupFieldCount > Me._requestManager.ListViewLookupThreshold Then
                                    ' Non-lookup fields are gathered once. They seed only the
                                    ' first batch, because the chunk starts from otherFields and
                                    ' is cleared after each batch is added.
                                    For Each fieldName As String In _fieldTypes.Keys
                                        If Not Me._lookupFields.Contains(fieldName) Then
                                            otherFields.Append(String.Concat("<FieldRef Name='", fieldName, "' />"))
                                        End If
                                    Next

                                    If Me._lookupFieldCount > 0 Then
                                        Dim lookupIndex As Integer = 0
                                        Dim chunk As New StringBuilder(otherFields.ToString, 255)
                                        Dim chunkCount As Integer = 0
                                        ' Worked case with threshold 3, plain field Title, and
                                        ' lookups A, B (Self, paired with Bref), C and D. A brings
                                        ' the count to 1. B adds B and Bref, reaching 3, so batch
                                        ' one is Title, A, B, Bref. C and D form batch two when
                                        ' the index reaches 4.
                                        Do
                                            Dim relatedField As String = String.Empty
                                            Dim chunkFull As Boolean = False
                                            Dim lookupField As String = Me._lookupFields.Item(lookupIndex)
                                            ' A Self lookup and its related field are appended
                                            ' together, so the pair is never split across batches.
                                            ' If the chunk already holds 5 or more refs, chunkFull
                                            ' closes the chunk and the index is not advanced, so
                                            ' the pair opens the next chunk.
                                            If Me._selfLookupFieldRefs.TryGetValue(lookupField, relatedField) Then
                                                If chunkCount < 5 Then
                                                    chunk.Append(String.Concat("<FieldRef Name='", lookupField, "' />"))
                                                    chunk.Append(String.Concat("<FieldRef Name='", relatedField, "' />"))
                                                    chunkCount += 2
                                                    lookupIndex += 1
                                                Else
                                                    chunkFull = True
                                                End If
                                            Else
                                                chunk.Append(String.Concat("<FieldRef Name='", lookupField, "' />"))
                                                chunkCount += 1
                                                lookupIndex += 1
                                            End If
                                            ' A chunk closes when it reaches the threshold, when
                                            ' the last lookup has been placed, or when a Self pair
                                            ' did not fit. Adding a Self pair can push the count
                                            ' one past the threshold.
                                            If chunkCount >= Me._requestManager.ListViewLookupThreshold OrElse lookupIndex >= Me._lookupFieldCount OrElse chunkFull Then
                                                FieldBatches.Add(chunk.ToString())
                                                chunk.Clear()
                                                chunkCount = 0
                                            End If
                                        Loop While Me._lookupFieldCount > lookupIndex
                                    End If
                                Else
                                    For Each fieldName As String In _fieldTypes.Keys
                                        otherFields.Append(String.Concat("<FieldRef Name='", fieldName, "' />"))
                                    Next
                                    Me.FieldBatches.Add(otherFields.ToString())
                                End If

                                ' Only RawXml collectors that have a cache publish their newly
                                ' built data to it, through the state object's StoreInCache.
                                If Me._collectorCache IsNot Nothing AndAlso collectState.ItemRequest.CollectResultType = RequestResultType.RawXml Then
                                    Dim collectActions As Action() = {AddressOf collectState.StoreInCache}
                                    ' Parallel.Invoke returns only after StoreInCache finishes, so the
                                    ' first request waits for it.
                                    Parallel.Invoke(collectActions)
                                End If
                            Else
                                ' Reuse path: the collector now refers to the same List object the
                                ' cache holds.
                                Me.FieldBatches = Me._collectorCache.FieldBatches
                            End If

                            ' Sending restarts from the first batch, and _batchCount records how
                            ' many batches this collection has.
                            Me._nextBatchIndex = 0
                            Me._batchCount = Me.FieldBatches.Count
                        End If

                        Me._regionalSettingsNode = listElement("RegionalSettings")
                        ' Locale and time zone IDs come from the first Locale and TimeZone
                        ' elements under RegionalSettings. A missing element or non-numeric text
                        ' throws, and the outer Catch handles it.
                        Me._localeId = System.Convert.ToInt32(Me._regionalSettingsNode.GetElementsByTagName("Locale")(0).InnerXml)
                        Me._timeZoneId = System.Convert.ToInt32(Me._regionalSettingsNode.GetElementsByTagName("TimeZone")(0).InnerXml)
                        Me._serverSettingsNode = listElement("ServerSettings")
                        ' With ServerSettings present, _serverRelativeUrl comes from its
                        ' ServerRelativeUrl child and is left unchanged if that child is missing.
                        ' Without ServerSettings, it is derived from RootFolder by
                        ' GetRelativeTreeLocation.
                        If Me._serverSettingsNode IsNot Nothing Then
                            Dim serverRelativeUrl As XmlElement
                            serverRelativeUrl = Me._serverSettingsNode.Item("ServerRelativeUrl")
                            If serverRelativeUrl IsNot Nothing Then
                                Me._serverRelativeUrl = serverRelativeUrl.InnerText
                            End If
                        Else
                            Me._serverRelativeUrl = HttpRequestManager.GetRelativeTreeLocation(listElement.Attributes("RootFolder").Value)
                        End If
                        ' Makes the folder site-relative. For example, "/sites/team/Docs/2024"
                        ' with _serverRelativeUrl "/sites/team" becomes "Docs/2024". The comparison ignores case.
                        If _folderUrl.StartsWith(_serverRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                            _folderUrl = _folderUrl.Substring(_serverRelativeUrl.Length)
                            If _folderUrl.StartsWith("/") Then
                                _folderUrl = _folderUrl.Substring(1)
                            End If
                        End If
                        ' Folder comes first, followed by the options from _extraQueryOptions.
                        Me._queryOptionsNode.InnerXml &= "<Folder>" & System.Security.SecurityElement.Escape(_folderUrl) & "</Folder>" & Me._extraQueryOptions
                        Try
                            ' Example: a request Url ending in "/sites/team", with RootFolder
                            ' "/sites/team/Docs", loses that suffix at its last case-insensitive
                            ' occurrence. Appending the root folder then gives the scheme and host
                            ' followed by "/sites/team/Docs". Otherwise the root folder is
                            ' appended to the whole Url.
                            If collectState.ItemRequest.Url.EndsWith(_serverRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                Me._listUrl = collectState.ItemRequest.Url.Remove(collectState.ItemRequest.Url.LastIndexOf(_serverRelativeUrl, StringComparison.InvariantCultureIgnoreCase)) & Me._rootFolder
                            Else
                                Me._listUrl = collectState.ItemRequest.Url & Me._rootFolder
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.ListItemCollector", "CollectListItem", "Preparing list url", ex.Message)
                        End Try
                    Catch exWebErr As SoapException
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.ListItemCollector", "CollectListItem", "Preparing request Xml", If(exWebErr.Detail IsNot Nothing, exWebErr.Detail.InnerText, exWebErr.Message))
                        Thread.Sleep(10000)
                        Throw New RemotingException(If(exWebErr.Detail IsNot Nothing, exWebErr.Detail.InnerText, exWebErr.Message), exWebErr)
                    End Try
                    ' The DataSet is assembled only after preparation succeeds. It holds the
                    ' schema table and the property-column table.
                    If collectState.ItemRequest.CollectResultType = RequestResultType.DataRow Then
                        Me._metadataSet = New DataSet("Metadata")
                        Me._metadataSet.Tables.Add(Me._fieldsTable)
                        Me._metadataSet.Tables.Add(Me._metadataPropertiesTable)
                    End If
                    Me.adb = 0
                    Me._collectedItemCount = 0
                    ' The completion handler is attached before the first send, so the
                    ' asynchronous reply to batch 0 reaches adr.
                    AddHandler _listsService.GetListItemsCompleted, AddressOf adr
                    SendCollectListItemRequest()
                Catch ex As Exception
                    ' The same details string is logged and also used in the message of the
                    ' RemotingException thrown after the 10-second pause.
                    Dim details As String = collectState.ItemRequest.Url & ", " & collectState.ItemRequest.RelativeUrl & ", " & _folderUrl & ", " & _queryNode.OuterXml
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.ListItemCollector", "CollectListItem", details)
                    Thread.Sleep(10000)
                    Throw New RemotingException("CollectListItem failed: " & details, ex)
                End Try
            End Sub

            ''' <summary>
            ''' Sends batch _nextBatchIndex asynchronously. Exceptions here are logged and not rethrown, and _requestPending
            ''' is set to False.
            ''' </summary>
            Private Sub SendCollectListItemRequest()
                ' OnPrepareCollect runs on _collectRequest before every batch, not only the first.
                Me._collectRequest.OnPrepareCollect()
                Try
                    ' The batch replaces the view fields before the cancel check. An empty FieldBatches
                    ' throws here and goes to the general handler.
                    Me._viewFieldsNode.InnerXml = Me.FieldBatches(_nextBatchIndex)
                    ' On cancellation CancelCollect runs and nothing is sent for this batch.
                    If Me._requestManager.CancelRequested Then
                        Me.CancelCollect()
                        Return
                    End If
                    ' With no view GUID, the view name is passed as Nothing; otherwise the view
                    ' GUID is sent. Both calls ask for at most 50 rows and reuse the same Query
                    ' and QueryOptions elements, so only the ViewFields content changes between
                    ' batches.
                    If Me._collectRequest.ViewGuid.Equals(Guid.Empty) Then
                        Me._listsService.GetListItemsAsync(Me._collectRequest.ListGuid.ToString(), Nothing, Me._queryNode, Me._viewFieldsNode, 50, Me._queryOptionsNode, Nothing)
                    Else
                        Me._listsService.GetListItemsAsync(Me._collectRequest.ListGuid.ToString(), Me._collectRequest.ViewGuid.ToString(), Me._queryNode, Me._viewFieldsNode, 50, Me._queryOptionsNode, Nothing)
                    End If
                Catch exWebErr As System.Net.WebException
                    ' A WebException at this point is logged together with its status, the item
                    ' count _collectedItemCount, the query options and the batch that was being sent.
                    Me._requestPending = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem(timeout)", exWebErr.Message)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem(timeout)", exWebErr.Status.ToString())
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem(timeout)", "Process has been quited at [" & Me._collectedItemCount & "] items")
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem(timeout)", "Process has been quited at [" & Me._queryOptionsNode.InnerXml & "]")
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemCollector", "SendCollectListItemRequest", Me._nextBatchIndex, Me._viewFieldsNode.InnerXml)
                Catch ex As Exception
                    ' Any other exception is logged the same way, without the status line. Neither
                    ' handler rethrows, so the caller sees no exception from a failed send.
                    Me._requestPending = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem", ex.Message)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem", "Process has been quited at [" & Me._collectedItemCount & "] items")
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem", "Process has been quited at [" & Me._queryOptionsNode.InnerXml & "]")
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemCollector", "SendCollectListItemRequest", Me._nextBatchIndex, Me._viewFieldsNode.InnerXml)
                End Try
            End Sub

        End Class
#End Region
    End Class
End Namespace
