' Turns a listener's list and view settings into SharePoint Lists web service GetListItems
' requests, splitting the requested fields into batches that are sent one at a time and
' asynchronously. Collect builds the CAML query, view-fields and query-options XML, resolves the
' view fields from the listener, the Views service or a default, then loads list metadata and
' matches its field definitions against those view fields. For DataRow results it builds a schema
' table and a result table; otherwise it builds a field-type map or reuses a matching cache. It
' fills _queryBatches, attaches the completion handler and calls RequestNextBatch.
' RequestNextBatch relies on the documents, elements, service proxy and batch cursor that Collect
' leaves in the fields.
Imports System.Collections.Generic
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.ViewManagement
Imports Pelvera.Windows.Application.Logging
Imports System.Data
Imports System.Xml
Imports System.Web.Services.Protocols

Namespace App.SharePointSync
Partial Public Class ListCollector

    Partial Private Class ListItemCollector
        Implements IDisposable

#Region "Variable Declaration"

        ''' <summary>
        ''' Storage for BaseSchema.
        ''' </summary>
        Private _cache As ClientContext2
        ''' <summary>
        ''' Listener that RequestNextBatch reads for the list and view GUIDs. Collect takes most of
        ''' its input from its own listener argument but also checks this field's ViewGuid when
        ''' building query options.
        ''' </summary>
        Private _request As ICollectListener
        Private _context As SharePointConnection
        ''' <summary>
        ''' Lists proxy is created fresh in each Collect and kept afterwards, because
        ''' RequestNextBatch and the GetListItemsCompleted handler work through it.
        ''' </summary>
        Private _listsService As Lists
        ''' <summary>
        ''' Lives only while a view definition is fetched; the Finally block disposes it and sets it
        ''' back to Nothing.
        ''' </summary>
        Private _viewsService As Views
        ''' <summary>
        ''' _queryDocument owns the query, view-fields and query-options elements sent with every
        ''' request; all three documents are recreated at the start of each Collect.
        ''' </summary>
        Private _queryDocument, _resultDocument As XmlDocument
        Private _schemaDocument As XmlDocument
        ''' <summary>
        ''' Query-options element; its inner XML is built once in Collect from the folder path and
        ''' _closingTag, then reused unchanged for every batch.
        ''' </summary>
        Private _rootElement As XmlElement
        Private _batchElement, _queryElement As XmlElement
        ''' <summary>
        ''' _batchElement2 is the view-fields element whose inner XML RequestNextBatch replaces with
        ''' the current batch; the other two point into the list metadata returned by LoadList.
        ''' </summary>
        Private _batchElement2, _pagingElement, _webElement As XmlElement

        Private _clonedViewNode As XmlNode

        ''' <summary>
        ''' Parsed from the first matching element under the paging element of the list metadata; a
        ''' missing element or non-numeric text throws and ends Collect through its outer catch.
        ''' </summary>
        Private _localeId As Integer
        Private _itemCount As Integer

        Private _dataSet As DataSet
        Private metadataSchemaTable As DataTable
        Private _resultTable As DataTable
        Private metadataSchemaRow As DataRow
        ''' <summary>
        ''' Maps each matched field's trimmed internal name to its field type. It is Friend so the
        ''' enclosing class can read it, and Hashtable.Add throws on a repeated name.
        ''' </summary>
        Friend metadataSchemaHashTable As Hashtable
        ''' <summary>
        ''' Starts as the listener's relative URL, becomes the list base URL when that is empty, and
        ''' loses any leading web-name prefix before it is escaped into the query options.
        ''' </summary>
        Private _currentUrl As String
        Private _currentName As String
        Private _baseUrl As String
        Private _attemptCount As Integer
        Private _errorBatchIndex As Integer

        ''' <summary>
        ''' Read with CInt from attributes of the list metadata, so a missing or non-numeric
        ''' attribute throws inside Collect.
        ''' </summary>
        Private _delayMilliseconds As Integer
        Private _batchSize As Integer
        ''' <summary>
        ''' Listener URL with its trailing web name removed, plus the list base URL; stays at its
        ''' previous value if building it fails, because that failure is only logged.
        ''' </summary>
        Private _contextName As String
        ''' <summary>
        ''' Cleared by RequestNextBatch whenever sending a request throws.
        ''' </summary>
        Private _isCollecting As Boolean
        Private _startedAt As DateTime
#End Region

#Region "Methods Declaration"

        ''' <summary>
        ''' Builds the query fields based on the DeclarativeQuery
        ''' </summary>
        Private Sub Collect(ByVal listener As ICollectListener, Optional ByVal flag As Boolean = True)
            ' The handler holds the listener and this collector. In this method it is raised only
            ' when a cache exists and raw XML is requested, after batches are rebuilt.
            Dim collectEnd As New CollectEndHandler()
            collectEnd._notifier = listener
            collectEnd._owner = Me
            ' Becomes True only when the cached field map and pending list are reused; that
            ' decides further down whether batches are rebuilt or taken from the cache.
            Dim usedCache As Boolean = False

            ' All documents are recreated on each call so that elements from an earlier collection
            ' are never mixed into the new request.
            _queryDocument = New XmlDocument()
            _rootElement = _queryDocument.CreateElement(ResourceStrings.LogMessages.gkx)
            _resultDocument = New XmlDocument()
            _schemaDocument = New XmlDocument()
            _schemaDocument.LoadXml(ResourceStrings.LogMessages.jxe)
            _batchElement = _schemaDocument.CreateElement(ResourceStrings.LogMessages.iht())
            _startedAt = DateTime.Now
            _currentUrl = listener.RelativeUrl
            ' The listener is told before any XML is built or any web call is made.
            listener.OnPrepareCollect()
            Try
                _queryElement = _queryDocument.CreateElement(ResourceStrings.LogMessages.goo())
                _queryElement.InnerXml = ResourceStrings.LogMessages.gos
                ' Both are reset because the checks below treat an empty _closingTag and a Nothing
                ' _batchElement2 as meaning nothing has been chosen yet in this call.
                _closingTag = String.Empty
                _batchElement2 = Nothing
                If listener.ViewQuery IsNot Nothing Then
                    Try
                        ' Missing or blank query text falls back to a default query, and raw-XML
                        ' requests get a different default; any other text is used as the query as
                        ' given.
                        If listener.ViewQuery.TT5nA Is Nothing OrElse
                                        listener.ViewQuery.TT5nA.Trim = String.Empty Then
                            _queryElement.InnerXml = ResourceStrings.LogMessages.gos
                            If listener.CollectResultType = RequestResultType.RawXml Then
                                _queryElement.InnerXml = ResourceStrings.LogMessages.ihu
                            End If
                        Else
                            _queryElement.InnerXml = listener.ViewQuery.TT5nA
                        End If
                        ' Explicit view fields fill both a fresh element and the node obtained
                        ' from _bindingTarget. Because _batchElement2 is then non-Nothing, the
                        ' Views service lookup below is skipped.
                        If Not String.IsNullOrWhiteSpace(listener.ViewQuery.ViewFields) Then
                            _clonedViewNode = CType(CallByName(_bindingTarget, ResourceStrings.LogMessages.ihv,
                                                    CallType.Get,
                                                    XmlNodeType.Element,
                                                    ResourceStrings.LogMessages.got, ""), XmlNode)
                            _clonedViewNode.InnerXml = listener.ViewQuery.ViewFields
                            _batchElement2 = _queryDocument.CreateElement(ResourceStrings.LogMessages.got)
                            _batchElement2.InnerXml = listener.ViewQuery.ViewFields
                        End If
                        ' Each enabled option appends a markup fragment to _closingTag, which is
                        ' inserted after the folder option when the query options are assembled.
                        If listener.ViewQuery.jkg Then
                            _closingTag &= ResourceStrings.LogMessages.ihw
                        End If
                        ' These fragments are added only when the stored request has no view GUID;
                        ' jkh selects which one.
                        If _request.ViewGuid.Equals(System.Guid.Empty) Then
                            If listener.ViewQuery.jkh Then
                                _closingTag &= ResourceStrings.LogMessages.hge
                            Else
                                _closingTag &= ResourceStrings.LogMessages.ihx
                            End If
                        End If
                        If listener.ViewQuery.IncludeMandatoryColumns Then
                            _closingTag &= ResourceStrings.LogMessages.hgb
                        Else
                            _closingTag &= ResourceStrings.LogMessages.hgb
                        End If
                    Catch ex As Exception
                        ' The failure is logged and rethrown, so the outer catch logs the request
                        ' details and wraps the error in a CollectionException.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                    ResourceStrings.LogMessages.iha,
                        ResourceStrings.LogMessages.ecc, ResourceStrings.LogMessages.џ, ex.Message)
                        Throw
                    End Try
                End If
                ' The saved view is asked for only when the listener gave no view fields and a
                ' view GUID is set.
                If (_batchElement2 Is Nothing) Then
                    If Not listener.ViewGuid.Equals(System.Guid.Empty) Then
                        Try
                            _viewsService = New Views()
                            _viewsService.Url = SharePointConnection.BuildServiceUrl(listener.Url,
                                                SharePointConnection.ManagementType.View)
                            _viewsService.Credentials = _context.Credentials
                            _context.ApplySoapAuthentication(_viewsService, listener.Url)
                            ' GetView returns the view definition, and the indexer picks the named
                            ' child element, which is Nothing when the view has none; that case
                            ' falls through to the default fields below.
                            _batchElement2 = _viewsService.GetView(listener.ListGuid.ToString(),
                            listener.ViewGuid.ToString())(ResourceStrings.LogMessages.got)
                            If _batchElement2 IsNot Nothing Then
                                _clonedViewNode = _batchElement2.CloneNode(True)
                            End If
                        Catch soapEx As SoapException
                            ' A SOAP fault is logged and treated as "no view fields", so the
                            ' default field set is used instead of ending the collection.
                            _batchElement2 = Nothing
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                    ResourceStrings.LogMessages.iha,
                                ResourceStrings.LogMessages.ecc,
                            ResourceStrings.LogMessages.ihy, soapEx.Detail.InnerText)
                        Finally
                            If _viewsService IsNot Nothing Then
                                _viewsService.Dispose()
                                _viewsService = Nothing
                            End If
                        End Try
                    End If
                End If
                ' Last fallback: a fixed default field set is used, and a copy goes into the node
                ' from _bindingTarget so both hold the same fields.
                If _batchElement2 Is Nothing Then
                    _batchElement2 = _queryDocument.CreateElement(ResourceStrings.LogMessages.got)
                    _batchElement2.InnerXml = ResourceStrings.LogMessages.ihz
                    _clonedViewNode = CType(CallByName(_bindingTarget, ResourceStrings.LogMessages.ihv,
                                                    CallType.Get,
                                                    XmlNodeType.Element,
                                                    ResourceStrings.LogMessages.got, ""), XmlNode)
                    _clonedViewNode.InnerXml = _batchElement2.InnerXml
                End If

                ' SOAP faults raised from here on are caught by the handler at the end of this
                ' block; other exceptions go to the outer catch.
                Try
                    _listsService = New Lists()
                    _listsService.Url = SharePointConnection.BuildServiceUrl(listener.Url,
                                        SharePointConnection.ManagementType.List)
                    _listsService.Credentials = _context.Credentials
                    _context.ApplySoapAuthentication(_listsService, listener.Url)
                    ' LoadList returns the list metadata element. Its attributes give the base
                    ' URL, delay and batch size, and its child elements give the field
                    ' definitions, paging data and web data used below.
                    Dim XMLDocumentl As XmlElement = _context.LegacyCollector.LoadList(listener.Url, listener.ListGuid, "", False)
                    _baseUrl = XMLDocumentl.Attributes(ResourceStrings.LogMessages.ªΘ).Value
                    _delayMilliseconds = CInt(XMLDocumentl.Attributes(ResourceStrings.LogMessages.hee).Value)
                    _batchSize = CInt(XMLDocumentl.Attributes(ResourceStrings.LogMessages.ghq).Value)
                    ' An empty relative URL means the list root, so the base URL from the metadata
                    ' becomes the folder.
                    If listener.RelativeUrl = String.Empty Then
                        _currentUrl = _baseUrl
                    End If
                    ' DataRow results need a schema table with internal name, display name and
                    ' type columns, plus a result table with one column per matched field.
                    If (listener.CollectResultType = RequestResultType.DataRow) Then
                        metadataSchemaHashTable = New Hashtable()
                        metadataSchemaTable = New DataTable(
                                        ResourceStrings.LogMessages.fly)
                        metadataSchemaTable.Columns.Add(ResourceStrings.LogMessages.flz)
                        metadataSchemaTable.Columns.Add(ResourceStrings.LogMessages.efn)
                        metadataSchemaTable.Columns.Add(ResourceStrings.LogMessages.egy)
                        _resultTable = New DataTable(ResourceStrings.LogMessages.iia)

                        Dim listItemSchema As XmlElement =
                                                        XMLDocumentl.Item(ResourceStrings.LogMessages.ely)
                        ' Every field definition is compared with every view field by trimmed
                        ' internal name, ignoring case. Each matching pair is handled inside its
                        ' own Try, so one bad pair is logged and the loops continue.
                        For Each listItemFieldElement As XmlElement In listItemSchema.ChildNodes
                            For Each viewField As XmlElement In _batchElement2
                                Try
                                    Dim internalName As String = listItemFieldElement.Attributes(ResourceStrings.LogMessages.ekt).Value
                                    If String.Equals(viewField.Attributes(ResourceStrings.LogMessages.ekt).Value.Trim(),
                                                    internalName.Trim(),
                                                    StringComparison.
                                                    InvariantCultureIgnoreCase) Then
                                        Dim metadataFilterFieldValue As String = Nothing
                                        Dim displayName As String = listItemFieldElement.Attributes(ResourceStrings.LogMessages.efn).Value
                                        Dim fieldType As String = listItemFieldElement.Attributes(ResourceStrings.LogMessages.egy).Value
                                        Dim hasFlagAttribute As Boolean = listItemFieldElement.HasAttribute(ResourceStrings.LogMessages.hew)
                                        Dim hasFilterAttribute As Boolean = listItemFieldElement.HasAttribute(ResourceStrings.LogMessages.eld)
                                        ' A filter value is read only when both attributes exist
                                        ' and the flag attribute equals the expected text,
                                        ' ignoring case. A field with the flag but no filter value
                                        ' only gets a log entry.
                                        If hasFilterAttribute Then
                                            Dim flagAttribute As Object = listItemFieldElement.Attributes(ResourceStrings.LogMessages.hew)
                                            If hasFlagAttribute AndAlso Not flagAttribute Is Nothing AndAlso String.Equals(listItemFieldElement.Attributes(ResourceStrings.LogMessages.hew).Value,
                                                                                ResourceStrings.LogMessages.iib,
                                                                         StringComparison.InvariantCultureIgnoreCase) Then
                                                Dim FilterFieldValue As Object = listItemFieldElement.Attributes(ResourceStrings.LogMessages.eld)
                                                If Not FilterFieldValue Is Nothing Then
                                                    metadataFilterFieldValue = listItemFieldElement.Attributes(ResourceStrings.LogMessages.eld).Value

                                                Else
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.iic,
                                                                              ResourceStrings.LogMessages.ecc,
                                                    internalName, ResourceStrings.LogMessages.iid)
                                                End If
                                            End If
                                        End If
                                        ' The schema row is added before the map entry and the
                                        ' result column. If Add throws for a repeated name, the
                                        ' row stays and the column does not, so the count check
                                        ' below sees the difference.
                                        metadataSchemaRow = metadataSchemaTable.NewRow()
                                        metadataSchemaRow(ResourceStrings.LogMessages.flz) = internalName
                                        metadataSchemaRow(ResourceStrings.LogMessages.efn) = displayName
                                        metadataSchemaRow(ResourceStrings.LogMessages.egy) = fieldType
                                        metadataSchemaTable.Rows.Add(
                                                        metadataSchemaRow)
                                        metadataSchemaHashTable.Add(
                                                        internalName, fieldType)
                                        _resultTable.Columns.Add(internalName)
                                        ' Fields that carry the flag attribute, or whose type is a
                                        ' known site type, become pending fields that are batched
                                        ' separately; those with a filter value also get an alias
                                        ' in _columnAliases.
                                        If hasFlagAttribute OrElse SharePointConnection.IsKnownSiteType(fieldType) Then
                                            _pendingItems.Add(internalName)
                                            If hasFilterAttribute AndAlso Not String.IsNullOrEmpty(metadataFilterFieldValue) Then
                                                _columnAliases.Add(internalName,
                                                        metadataFilterFieldValue)
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                            ResourceStrings.LogMessages.eei,
                                        ResourceStrings.LogMessages.ecc, ResourceStrings.LogMessages.iie, ex.Message)
                                End Try
                            Next
                        Next
                    Else
                        ' Outside DataRow mode, only the field-type map and the pending list are
                        ' needed, and they are rebuilt only when there is no cache or the cache
                        ' does not match this listener and these view fields.
                        If _cache Is Nothing OrElse Not _cache.IsMatch(
                                                        listener, _batchElement2) Then

                            metadataSchemaHashTable = New Hashtable()

                            Dim fieldsElement As XmlElement =
                                                    XMLDocumentl.Item(ResourceStrings.LogMessages.ely)
                            For Each fieldElement As XmlElement In fieldsElement.ChildNodes
                                For Each viewField As XmlElement In _batchElement2
                                    Try
                                        ' Here the internal name is trimmed once when it is read,
                                        ' so the map key is the trimmed name, matching the DataRow
                                        ' branch's comparison.
                                        Dim internalName As String = fieldElement.Attributes(ResourceStrings.LogMessages.ekt).Value.Trim()
                                        If String.Equals(viewField.Attributes(ResourceStrings.LogMessages.ekt).Value.Trim(),
                                                    internalName,
                                                    StringComparison.
                                                    InvariantCultureIgnoreCase) Then
                                            Dim metadataFilterFieldValue As String = Nothing
                                            Dim fieldType As String = fieldElement.Attributes(ResourceStrings.LogMessages.egy).Value
                                            Dim hasFlagAttribute As Boolean = fieldElement.HasAttribute(ResourceStrings.LogMessages.hew)
                                            Dim hasFilterAttribute As Boolean = fieldElement.HasAttribute(ResourceStrings.LogMessages.eld)
                                            If hasFilterAttribute Then
                                                Dim flagAttribute As Object = fieldElement.Attributes(ResourceStrings.LogMessages.hew)
                                                If hasFlagAttribute AndAlso Not flagAttribute Is Nothing AndAlso String.Equals(fieldElement.Attributes(ResourceStrings.LogMessages.hew).Value,
                                                                                    ResourceStrings.LogMessages.iib,
                                                                             StringComparison.InvariantCultureIgnoreCase) Then
                                                    Dim FilterFieldValue As Object = fieldElement.Attributes(ResourceStrings.LogMessages.eld)
                                                    If Not FilterFieldValue Is Nothing Then
                                                        metadataFilterFieldValue =
                                                        fieldElement.Attributes(ResourceStrings.LogMessages.eld).Value
                                                    Else
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.iic,
                                                                                  ResourceStrings.LogMessages.ecc,
                                                        internalName, ResourceStrings.LogMessages.iid)
                                                    End If
                                                End If
                                            End If
                                            metadataSchemaHashTable.Add(
                                                                internalName, fieldType)
                                            If hasFlagAttribute OrElse SharePointConnection.IsKnownSiteType(fieldType) Then
                                                _pendingItems.Add(internalName)
                                                If hasFilterAttribute AndAlso Not String.IsNullOrEmpty(metadataFilterFieldValue) Then
                                                    _columnAliases.Add(internalName,
                                                            metadataFilterFieldValue)
                                                End If
                                            End If
                                        End If

                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                                ResourceStrings.LogMessages.eei,
                                          ResourceStrings.LogMessages.ecc, ResourceStrings.LogMessages.iif, ex.Message)
                                    End Try
                                Next
                            Next
                        Else
                            ' On a cache hit the cached map and pending list replace the current
                            ' ones, and batches are later taken from the cache as well.
                            metadataSchemaHashTable = _cache._metadataSchemaHashTable
                            _pendingItems = _cache._excludedFields
                            usedCache = True
                        End If
                    End If

                    ' In DataRow mode each matched field should give exactly one schema row and
                    ' one result column. A mismatch is logged, and batch construction is skipped
                    ' for this call.
                    If listener.CollectResultType = RequestResultType.DataRow AndAlso
                            (_resultTable.Columns.Count <> metadataSchemaTable.Rows.Count) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                ResourceStrings.LogMessages.iha,
                        ResourceStrings.LogMessages.ecc, ResourceStrings.LogMessages.iig)
                    Else

                        ' Holds the field references that are not pending; they form the start of
                        ' the first batch.
                        Dim fieldRefs As New Text.StringBuilder()

                        ' Set up the ViewFields.
                        _failedCount = _pendingItems.Count
                        ' Batches are rebuilt unless a cache exists, the result type is not
                        ' DataRow and the cache was actually reused.
                        If _cache Is Nothing OrElse
                                    listener.CollectResultType =
                                    RequestResultType.DataRow OrElse
                                                            Not usedCache Then
                            ' With more pending fields than MaxRetries, pending fields are split
                            ' across batches. Example with MaxRetries 3, non-pending X and pending
                            ' A, B (alias b), C, D: the first batch gets X, A, B, b and is flushed
                            ' at count 3; C and D form the second batch, flushed when the index
                            ' reaches 4.
                            If _failedCount > _context.MaxRetries Then
                                For Each key As String In metadataSchemaHashTable.Keys
                                    If Not _pendingItems.Contains(key) Then
                                        fieldRefs.Append(ResourceStrings.LogMessages.fjt &
                                                    key &
                                                    ResourceStrings.LogMessages.iih)
                                    End If
                                Next
                                ' The builder starts with the non-pending references, and Clear
                                ' empties it after each flush, so only the first batch carries
                                ' them.
                                If _failedCount > 0 Then
                                    Dim fieldIndex As Integer = 0
                                    Dim batchBuilder As New Text.StringBuilder(
                                            fieldRefs.ToString(), 255)
                                    Dim batchFieldCount As Integer = 0
                                    Do
                                        Dim fieldName As String
                                        Dim fieldDisplayName As String =
                                                        String.Empty
                                        Dim flushBatch As Boolean = False
                                        fieldName = _pendingItems(fieldIndex)
                                        If _columnAliases.TryGetValue(fieldName,
                                                           fieldDisplayName) Then
                                            ' An aliased field needs two references in the same
                                            ' batch. If five or more are already queued, the batch
                                            ' is flushed without advancing the index, so the same
                                            ' field is tried again in an empty batch.
                                            If batchFieldCount < 5 Then
                                                batchBuilder.Append(ResourceStrings.LogMessages.fjt &
                                                        fieldName &
                                                        ResourceStrings.LogMessages.iih)
                                                batchBuilder.Append(ResourceStrings.LogMessages.fjt &
                                                            fieldDisplayName &
                                                            ResourceStrings.LogMessages.iih)
                                                batchFieldCount += 2
                                                fieldIndex += 1
                                            Else
                                                flushBatch = True
                                            End If
                                        Else
                                            batchBuilder.Append(ResourceStrings.LogMessages.fjt &
                                                    fieldName & ResourceStrings.LogMessages.iih)
                                            batchFieldCount += 1
                                            fieldIndex += 1
                                        End If
                                        ' A batch is closed when it reaches MaxRetries references,
                                        ' when the last pending field has been placed, or when an
                                        ' alias did not fit.
                                        If batchFieldCount >= _context.MaxRetries OrElse
                                                        fieldIndex >= _failedCount OrElse
                                                            flushBatch Then

                                            _queryBatches.Add(batchBuilder.ToString())
                                            batchBuilder.Clear()
                                            batchFieldCount = 0
                                        End If
                                    Loop While Not fieldIndex >= _failedCount
                                End If
                            Else
                                ' With few pending fields, every field in the map goes into one
                                ' single batch.
                                For Each key As String In metadataSchemaHashTable.Keys
                                    fieldRefs.Append(ResourceStrings.LogMessages.fjt &
                                                    key &
                                                    ResourceStrings.LogMessages.iih)
                                Next
                                _queryBatches.Add(fieldRefs.ToString())
                            End If
                            If Not _cache Is Nothing AndAlso
                                listener.CollectResultType =
                            Pelvera.SharePoint.Remoting.RequestManagement.RequestResultType.RawXml Then
                                ' Parallel.Invoke returns only after RaiseEndCollect has finished,
                                ' so the end event runs before the request set-up continues.
                                Threading.Tasks.Parallel.Invoke(AddressOf collectEnd.RaiseEndCollect)
                            End If
                        Else
                            ' The cached batch strings are reused, so the field layout matches the
                            ' cached field map.
                            _queryBatches = _cache._fieldNames
                        End If
                        ' The batch cursor starts at zero, and RequestNextBatch sends
                        ' _queryBatches at that index.
                        _batchIndex = 0
                        _batchCount = _queryBatches.Count
                    End If
                    _pagingElement = XMLDocumentl.Item(ResourceStrings.LogMessages.hen)
                    _localeId = Convert.ToInt32(
                                _pagingElement.GetElementsByTagName(ResourceStrings.LogMessages.heo(
                            ))(0).InnerXml)
                    _itemCount = Convert.ToInt32(
                            _pagingElement.GetElementsByTagName(
                        ResourceStrings.LogMessages.hep(
                            ))(0).InnerXml)
                    ' The web element's child text gives the web name; without a web element, the
                    ' parent folder of the base URL is used instead.
                    _webElement = XMLDocumentl.Item(ResourceStrings.LogMessages.hes)
                    If Not _webElement Is Nothing Then
                        Dim childElement As XmlElement =
                        _webElement.Item(ResourceStrings.LogMessages.het)
                        If Not childElement Is Nothing Then
                            _currentName = childElement.InnerText
                        End If
                    Else
                        _currentName = SharePointConnection.GetParentFolder(
                            XMLDocumentl.Attributes(
                        ResourceStrings.LogMessages.ªΘ).Value)
                    End If
                    ' Prefix removal is a plain case-insensitive text match. Example: name "Team"
                    ' and URL "Team/Docs" give "/Docs", and one leading character is then dropped
                    ' if the text starts with the separator string.
                    If _currentUrl.StartsWith(_currentName, StringComparison.InvariantCultureIgnoreCase) Then
                        _currentUrl = _currentUrl.Substring(_currentName.Length)
                        If _currentUrl.StartsWith(ResourceStrings.LogMessages.Ψ) Then
                            _currentUrl = _currentUrl.Substring(1)
                        End If
                    End If
                    ' InnerXml is reparsed on every set, so the concatenation must form
                    ' well-formed XML. _currentUrl is escaped; _closingTag is inserted as markup.
                    _rootElement.InnerXml = _rootElement.InnerXml &
                                ResourceStrings.LogMessages.hft &
                                System.Security.SecurityElement.Escape(_currentUrl) & ResourceStrings.LogMessages.hfu & _closingTag
                    Try
                        ' Example: listener URL "h/Team" and name "Team" give "h/" followed by the
                        ' base URL. The end test is case-sensitive, but the cut point uses a
                        ' case-insensitive last match.
                        If listener.Url.EndsWith(_currentName,
                                System.StringComparison.InvariantCulture) Then
                            _contextName = listener.Url.Remove(listener.Url.LastIndexOf(_currentName, StringComparison.InvariantCultureIgnoreCase)) &
                            _baseUrl

                        Else
                            _contextName = listener.Url & _baseUrl
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                ResourceStrings.LogMessages.iic,
                            ResourceStrings.LogMessages.ecc, ResourceStrings.LogMessages.iii, ex.Message)
                    End Try
                Catch soapEx As SoapException
                    ' The SOAP fault detail is logged and, after a 10-second pause, wrapped in a
                    ' CollectionException. That exception lands in the outer catch, which logs,
                    ' waits and wraps it again.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                ResourceStrings.LogMessages.iic,
                            ResourceStrings.LogMessages.ecc, ResourceStrings.LogMessages.iij, soapEx.Detail.InnerText)
                    Threading.Thread.Sleep(10000)
                    Throw New SiteManagement.CollectionException(soapEx.Detail.InnerText, soapEx)
                End Try

                ' The tables are attached only now, after the loops have filled the schema table.
                If listener.CollectResultType = RequestResultType.DataRow Then
                    _dataSet = New DataSet(ResourceStrings.LogMessages.iik)
                    _dataSet.Tables.Add(metadataSchemaTable)
                    _dataSet.Tables.Add(_resultTable)
                End If

                ' Both counters start at zero before the first request of this collection.
                _attemptCount = 0
                _errorBatchIndex = 0
                ' The proxy is new in this call, so the completion handler is attached once per
                ' instance.
                AddHandler _listsService.GetListItemsCompleted,
                        AddressOf OnGetListItemsCompleted

                ' Collect sends only the first batch; later results arrive through the
                ' GetListItemsCompleted handler.
                RequestNextBatch()
            Catch ex As Exception

                ' The details join the listener URLs, the resolved folder and the query XML, so
                ' the log shows exactly what was being requested.
                Dim details As String = listener.Url & ResourceStrings.LogMessages.iil & listener.RelativeUrl & ResourceStrings.LogMessages.iil & _currentUrl & ResourceStrings.LogMessages.iil & _queryElement.OuterXml

                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    ResourceStrings.LogMessages.iic, ResourceStrings.LogMessages.ecc, details)
                ' Waits 10 seconds before the wrapped exception reaches the caller.
                Threading.Thread.Sleep(10000)
                Throw New SiteManagement.CollectionException(ResourceStrings.LogMessages.iim & details, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Sends the batch at _batchIndex: it writes that batch into the view-fields element, then
        ''' either cancels when the connection reports it is busy or starts an asynchronous
        ''' GetListItems call. It returns at once, and failures while sending are logged here
        ''' without being rethrown.
        ''' </summary>
        Private Sub RequestNextBatch()

            ' The stored request is notified before each batch, not only once per collection.
            _request.OnPrepareCollect()
            Try
                ' Modify the elements on the views.
                _batchElement2.InnerXml = _queryBatches(_batchIndex)

                If _context.IsCollectionBusy Then
                    Cancel()
                Else
                    ' Without a view GUID, Nothing is passed as the view, so the supplied query,
                    ' fields and options define the request; otherwise the view GUID is sent along
                    ' with them.
                    If (_request.ViewGuid.Equals(System.Guid.Empty)) Then
                        ' The call passes 50 as the row limit, together with the shared query and
                        ' query-options elements built in Collect.
                        _listsService.GetListItemsAsync(_request.ListGuid.ToString(), Nothing, _queryElement, _batchElement2, 50, _rootElement, Nothing)
                    Else

                        _listsService.GetListItemsAsync(
                                    _request.ListGuid.ToString,
                                    _request.ViewGuid.ToString,
                                    _queryElement, _batchElement2, 50, _rootElement, Nothing)
                    End If
                End If
            Catch webEx As System.Net.WebException
                ' A failed send clears the collecting flag. The message, status, error batch
                ' index, query options and current batch XML are then logged so the failed request
                ' can be rebuilt from the log.
                If _isCollecting Then
                    _isCollecting = False
                End If
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                ResourceStrings.LogMessages.dyp,
            ResourceStrings.LogMessages.ihd, webEx.Message)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                ResourceStrings.LogMessages.dyp,
                    ResourceStrings.LogMessages.ihd, webEx.Status.ToString())
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                ResourceStrings.LogMessages.dyp,
                        ResourceStrings.LogMessages.ihd, ResourceStrings.LogMessages.ihe & _errorBatchIndex & ResourceStrings.LogMessages.ihf)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                ResourceStrings.LogMessages.dyp,
                            ResourceStrings.LogMessages.ihd, ResourceStrings.LogMessages.ihe & _rootElement.InnerXml & ResourceStrings.LogMessages.efj)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                ResourceStrings.LogMessages.iha,
                                ResourceStrings.LogMessages.ihs, _batchIndex, _batchElement2.InnerXml)
            Catch ex As Exception
                ' Other failures are handled in the same way, except that no web status is
                ' available to log.
                If _isCollecting Then
                    _isCollecting = False
                End If
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                ResourceStrings.LogMessages.dyp,
            ResourceStrings.LogMessages.ecc, ex.Message)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                ResourceStrings.LogMessages.dyp,
                    ResourceStrings.LogMessages.ecc, ResourceStrings.LogMessages.ihe & _errorBatchIndex & ResourceStrings.LogMessages.ihf)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                ResourceStrings.LogMessages.dyp,
                            ResourceStrings.LogMessages.ecc, ResourceStrings.LogMessages.ihe & _rootElement.InnerXml & ResourceStrings.LogMessages.efj)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                ResourceStrings.LogMessages.iha,
                                ResourceStrings.LogMessages.ihs, _batchIndex, _batchElement2.InnerXml)
            End Try
        End Sub
#End Region

    End Class

End Class
End Namespace
