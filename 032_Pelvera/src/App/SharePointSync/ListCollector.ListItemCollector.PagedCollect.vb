' Builds the query, view-field and query-option XML for reading a SharePoint list's items through
' the Lists SOAP service, then fetches those items in one or more field batches. CollectListItems
' takes the view fields from the request, from a view fetched by GUID, or from a default. It reads
' list metadata through LoadList and splits the field names into _queryBatches, or reuses them
' from _cache on a match. FetchBatch then sends one batch per call, merges each reply through
' MergeResult and recurses until the last batch, after which CollectItems runs. Both methods work
' through the collector's shared fields, so CollectListItems must finish its setup before
' FetchBatch is first called.
Imports System.Xml
Imports Pelvera.Windows.Application.Logging

Imports System.Net
Imports System.Web.Services.Protocols
Imports System.Text
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.ViewManagement

Imports System.Threading

Namespace App.SharePointSync
    Partial Public Class ListCollector
        Partial Private Class ListItemCollector
            Implements IDisposable

#Region "Variables"

            ''' <summary>
            ''' CollectListItems creates this proxy only to resolve a view GUID, and its Finally
            ''' block disposes it and sets it back to Nothing.
            ''' </summary>
            Private _views As Views

#End Region


            ''' <summary>
            ''' Resets the per-request XML and query state, then builds field batches in one of
            ''' three ways: DataRow results, a cache miss, or a cache hit. Any failure, including a
            ''' wrapped SOAP failure, is logged with the URLs and query XML, followed by a
            ''' ten-second pause, and is rethrown as a SharePointException. It ends by starting the
            ''' recursive FetchBatch chain at batch zero.
            ''' </summary>
            Private Sub CollectListItems(ByVal request As IListItemPaging)

                ' This context is only used further down, when a cache exists and the result type
                ' is RawXml, to run RaiseCollect.
                Dim collectContext As New CollectContext()
                collectContext._request = request
                collectContext._owner = Me
                ' Set to True only in the cache-hit branch; it later stops the batches from being
                ' rebuilt and makes the code reuse the cached field names.
                Dim cachable As Boolean = False

                'Initialise necessary XML nodes; load the XML template into _schemaDocument
                _queryDocument = New XmlDocument()

                ' The root element later receives the query options: the escaped folder URL plus
                ' every fragment gathered in _closingTag.
                _rootElement = _queryDocument.CreateElement(SharePointDefinition.ResourceStrings.gkx())

                _resultDocument = New XmlDocument()
                _schemaDocument = New XmlDocument()
                _schemaDocument.LoadXml(SharePointDefinition.ResourceStrings.jxe())
                _batchElement = _schemaDocument.CreateElement(SharePointDefinition.ResourceStrings.iht())


                ' _currentUrl starts as the request's relative URL; it may be replaced by the
                ' list's base URL and then trimmed relative to the web name before it goes into
                ' the query options.
                _startedAt = DateTime.Now
                _currentUrl = request.RelativeUrl
                ' This cast sits outside the Try, so a request that does not implement
                ' ICollectListener throws InvalidCastException without the SharePointException
                ' wrapping.
                DirectCast(request, ICollectListener).OnPrepareCollect()

                Try

                    _queryElement = _queryDocument.CreateElement(SharePointDefinition.ResourceStrings.goo())

                    _queryElement.InnerXml = SharePointDefinition.ResourceStrings.gos()

                    ' _closingTag is only ever appended to with &=, so it must be emptied here or
                    ' fragments from an earlier request on this instance would carry over.
                    _closingTag = ""

                    ' Nothing here means no view fields have been chosen yet; the checks after the
                    ' ViewQuery block use it to fall back first to the view GUID and then to the
                    ' default field set.
                    _batchElement2 = Nothing


                    If request.ViewQuery IsNot Nothing Then
                        Try
                            ' A blank TT5nA leaves the default query, and RawXml requests switch
                            ' to a different default; otherwise the caller's query text replaces
                            ' the element's contents.
                            If request.ViewQuery.TT5nA Is Nothing OrElse request.ViewQuery.TT5nA.Trim() = String.Empty Then
                                _queryElement.InnerXml = SharePointDefinition.ResourceStrings.gos()

                                If request.CollectResultType = RequestManagement.RequestResultType.RawXml Then
                                    _queryElement.InnerXml = SharePointDefinition.ResourceStrings.ihu()
                                End If

                            Else
                                _queryElement.InnerXml = request.ViewQuery.TT5nA
                            End If


                            ' Caller-supplied view fields go into two nodes: a node created
                            ' through a late-bound CallByName getter on _bindingTarget, and
                            ' _batchElement2 in _queryDocument. Every later batch overwrites
                            ' _batchElement2's contents with a different field list.
                            If Not String.IsNullOrWhiteSpace(request.ViewQuery.ViewFields) Then
                                _clonedViewNode = CallByName(_bindingTarget, SharePointDefinition.ResourceStrings.ihv(), CallType.Get, XmlNodeType.Element, SharePointDefinition.ResourceStrings.got(), "")
                                _clonedViewNode.InnerXml = request.ViewQuery.ViewFields
                                _batchElement2 = _queryDocument.CreateElement(SharePointDefinition.ResourceStrings.got())
                                _batchElement2.InnerXml = request.ViewQuery.ViewFields
                            End If

                            ' Each flag set on the view query adds one more fragment to
                            ' _closingTag; the order of the appends is the order of the fragments
                            ' in the final query options.
                            If request.ViewQuery.jkg Then


                                _closingTag &= SharePointDefinition.ResourceStrings.ihw()


                            End If

                            ' Only when _request has no view GUID is one of these two fragments
                            ' added, chosen by jkh.
                            If _request.ViewGuid.Equals(Guid.Empty) Then
                                If request.ViewQuery.jkh Then

                                    _closingTag &= SharePointDefinition.ResourceStrings.hge()

                                Else

                                    _closingTag &= SharePointDefinition.ResourceStrings.ihx()

                                End If
                            End If


                            If request.ViewQuery.IncludeMandatoryColumns Then

                                _closingTag &= SharePointDefinition.ResourceStrings.hgb()

                            Else

                                _closingTag &= SharePointDefinition.ResourceStrings.hgb()

                            End If

                        Catch ex As Exception
                            ' The failure is logged here and then rethrown, so the outer Catch
                            ' also logs it and wraps it with the request URLs.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.iha(), SharePointDefinition.ResourceStrings.ecc(), SharePointDefinition.ResourceStrings.џ(), ex.Message)
                            Throw
                        End Try

                    End If

                    ' A view is fetched by GUID only when the request gave no view fields;
                    ' explicit view fields always win.
                    If _batchElement2 Is Nothing Then

                        If Not request.ViewGuid.Equals(Guid.Empty) Then

                            Try

                                _views = New Views()
                                _views.Url = SharePointConnection.BuildServiceUrl(request.Url, SharePointConnection.ManagementType.View)
                                _views.Credentials = _context.Credentials
                                _context.ApplySoapAuthentication(_views, request.Url)
                                ' The returned view node is indexed by child element name; if that
                                ' child is missing, _batchElement2 stays Nothing and the default
                                ' field set is used below.
                                _batchElement2 = _views.GetView(request.ListGuid.ToString(), request.ViewGuid.ToString())(SharePointDefinition.ResourceStrings.got())
                                If _batchElement2 IsNot Nothing Then
                                    _clonedViewNode = _batchElement2.CloneNode(True)
                                End If


                            Catch soapEx As SoapException
                                ' A SOAP fault while reading the view is logged and not rethrown;
                                ' the method continues with the default field set. Other exception
                                ' types still reach the outer Catch.
                                _batchElement2 = Nothing
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.iha(), SharePointDefinition.ResourceStrings.ecc(), SharePointDefinition.ResourceStrings.ihy(), soapEx.Detail.InnerText)
                            Finally
                                If _views IsNot Nothing Then
                                    _views.Dispose()
                                    _views = Nothing
                                End If
                            End Try

                        End If

                    End If

                    ' Last fallback: with neither request view fields nor a usable view, the
                    ' default field XML fills both _batchElement2 and the cloned view node so that
                    ' they match.
                    If _batchElement2 Is Nothing Then
                        _batchElement2 = _queryDocument.CreateElement(SharePointDefinition.ResourceStrings.got())
                        _batchElement2.InnerXml = SharePointDefinition.ResourceStrings.ihz()
                        _clonedViewNode = CallByName(_bindingTarget, SharePointDefinition.ResourceStrings.ihv(), CallType.Get, XmlNodeType.Element, SharePointDefinition.ResourceStrings.got(), "")
                        _clonedViewNode.InnerXml = _batchElement2.InnerXml

                    End If

                    'Create an instance of the Lists web service and get necessary information
                    'and build up the queries and store in an XML array

                    Try

                        ' The service proxy is kept in a field because FetchBatch sends every
                        ' batch through this same instance, with these credentials and this SOAP
                        ' authentication.
                        _listsService = New Lists()
                        _listsService.Url = SharePointConnection.BuildServiceUrl(request.Url, SharePointConnection.ManagementType.List)
                        _listsService.Credentials = _context.Credentials
                        _context.ApplySoapAuthentication(_listsService, request.Url)

                        Dim listElement As XmlElement = _context.LegacyCollector.LoadList(request.Url, request.ListGuid, "", False)

                        ' _baseUrl is read from the list's attributes; it replaces an empty
                        ' relative URL and forms the end of _contextName.
                        _baseUrl = listElement.Attributes(SharePointDefinition.ResourceStrings.ªΘ()).Value


                        ' CInt throws on a missing or non-numeric attribute; that failure is not a
                        ' SoapException, so it passes the inner Catch and is wrapped by the outer
                        ' one.
                        _delayMilliseconds = CInt(listElement.Attributes(SharePointDefinition.ResourceStrings.hee()).Value)

                        _batchSize = CInt(listElement.Attributes(SharePointDefinition.ResourceStrings.ghq()).Value)

                        If request.RelativeUrl = String.Empty Then
                            _currentUrl = _baseUrl
                        End If

                        ' The DataRow path also builds a schema table with three columns per
                        ' matched field and gives _resultTable one column per matched field. The
                        ' RawXml path below only fills the hashtable.
                        If request.CollectResultType = RequestManagement.RequestResultType.DataRow Then

                            metadataSchemaHashTable = New Hashtable()
                            metadataSchemaTable = New DataTable(SharePointDefinition.ResourceStrings.fly())
                            metadataSchemaTable.Columns.Add(SharePointDefinition.ResourceStrings.flz())
                            metadataSchemaTable.Columns.Add(SharePointDefinition.ResourceStrings.efn())
                            metadataSchemaTable.Columns.Add(SharePointDefinition.ResourceStrings.egy())

                            _resultTable = New DataTable(SharePointDefinition.ResourceStrings.iia())

                            Dim fieldsListNode As XmlElement = listElement(SharePointDefinition.ResourceStrings.ely())

                            ' Every list field is compared with every view field, so the work
                            ' grows with the product of the two counts. Only list fields that
                            ' appear in the view are kept.
                            For Each fieldsChildElement As XmlElement In fieldsListNode.ChildNodes

                                For Each field As XmlElement In _batchElement2
                                    Try
                                        Dim fieldInternalName As String = fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.ekt()).Value

                                        ' Names are compared trimmed and case-insensitively. On
                                        ' this path the stored internal name keeps its original
                                        ' spacing, while the cache-miss path below stores it
                                        ' trimmed.
                                        If String.Equals(field.Attributes(SharePointDefinition.ResourceStrings.ekt()).Value.Trim(), fieldInternalName.Trim(), StringComparison.InvariantCultureIgnoreCase) Then

                                            Dim fieldName As String = fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.efn()).Value
                                            Dim fieldType As String = fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.egy()).Value


                                            Dim hasReturnFieldAttribute As Boolean = fieldsChildElement.HasAttribute(SharePointDefinition.ResourceStrings.hew())

                                            Dim addCurrentdField As Boolean = fieldsChildElement.HasAttribute(SharePointDefinition.ResourceStrings.eld())

                                            Dim mappingValue As String = Nothing


                                            If addCurrentdField Then

                                                ' A mapping value is taken only when the field
                                                ' carries both attributes and the hew attribute
                                                ' equals the iib value, ignoring case; in every
                                                ' other case mappingValue stays Nothing and no alias
                                                ' is recorded.
                                                If hasReturnFieldAttribute AndAlso fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.hew()) IsNot Nothing AndAlso String.Equals(fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.hew()).Value, SharePointDefinition.ResourceStrings.iib(), StringComparison.InvariantCultureIgnoreCase) Then

                                                    If fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.eld()) IsNot Nothing Then
                                                        mappingValue = fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.eld()).Value

                                                    Else
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.iic(), SharePointDefinition.ResourceStrings.ecc(), fieldInternalName, SharePointDefinition.ResourceStrings.iid())
                                                    End If

                                                End If

                                            End If


                                            ' The schema row is added before the hashtable entry
                                            ' and the result column. If Hashtable.Add throws on a
                                            ' duplicate internal name, the row stays but the
                                            ' column is never added, which trips the count check
                                            ' further down.
                                            metadataSchemaRow = metadataSchemaTable.NewRow()
                                            metadataSchemaRow(SharePointDefinition.ResourceStrings.flz()) = fieldInternalName
                                            metadataSchemaRow(SharePointDefinition.ResourceStrings.efn()) = fieldName
                                            metadataSchemaRow(SharePointDefinition.ResourceStrings.egy()) = fieldType
                                            metadataSchemaTable.Rows.Add(metadataSchemaRow)
                                            metadataSchemaHashTable.Add(fieldInternalName, fieldType)

                                            _resultTable.Columns.Add(fieldInternalName)


                                            ' A field becomes pending, and is later queried in the
                                            ' split batches, when it carries the hew attribute or
                                            ' its type is one that
                                            ' SharePointConnection.IsKnownSiteType accepts.
                                            If hasReturnFieldAttribute OrElse SharePointConnection.IsKnownSiteType(fieldType) Then

                                                _pendingItems.Add(fieldInternalName)

                                                If addCurrentdField AndAlso Not String.IsNullOrEmpty(mappingValue) Then

                                                    ' Dictionary.Add throws if the same internal name is
                                                    ' aliased twice; the Catch below logs that and moves
                                                    ' on to the next field.
                                                    _columnAliases.Add(fieldInternalName, mappingValue)

                                                End If

                                            End If
                                        End If


                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ecc(), SharePointDefinition.ResourceStrings.iie(), ex.Message)
                                    End Try
                                Next
                            Next

                        ElseIf _cache Is Nothing OrElse Not _cache.IsMatch(request, _batchElement2) Then

                            metadataSchemaHashTable = New Hashtable()

                            Dim fieldsListNode As XmlElement = listElement(SharePointDefinition.ResourceStrings.ely())

                            For Each fieldsChildElement As XmlElement In fieldsListNode.ChildNodes

                                For Each field As XmlElement In _batchElement2

                                    Try

                                        Dim fieldInternalName As String = fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.ekt()).Value.Trim()


                                        If String.Equals(field.Attributes(SharePointDefinition.ResourceStrings.ekt()).Value.Trim(), fieldInternalName, StringComparison.InvariantCultureIgnoreCase) Then

                                            Dim fieldType As String = fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.egy()).Value

                                            Dim hasReturnFieldAttribute As Boolean = fieldsChildElement.HasAttribute(SharePointDefinition.ResourceStrings.hew())

                                            Dim addCurrentdField As Boolean = fieldsChildElement.HasAttribute(SharePointDefinition.ResourceStrings.eld())

                                            Dim mappingValue As String = Nothing

                                            If addCurrentdField Then

                                                If hasReturnFieldAttribute AndAlso fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.hew()) IsNot Nothing AndAlso String.Equals(fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.hew()).Value, SharePointDefinition.ResourceStrings.iib(), StringComparison.InvariantCultureIgnoreCase) Then
                                                    If fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.eld()) IsNot Nothing Then
                                                        mappingValue = fieldsChildElement.Attributes(SharePointDefinition.ResourceStrings.eld()).Value
                                                    Else
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.iic(), SharePointDefinition.ResourceStrings.ecc(), fieldInternalName, SharePointDefinition.ResourceStrings.iid())
                                                    End If
                                                End If

                                            End If


                                            metadataSchemaHashTable.Add(fieldInternalName, fieldType)

                                            If hasReturnFieldAttribute OrElse SharePointConnection.IsKnownSiteType(fieldType) Then

                                                _pendingItems.Add(fieldInternalName)

                                                If addCurrentdField AndAlso Not String.IsNullOrEmpty(mappingValue) Then
                                                    _columnAliases.Add(fieldInternalName, mappingValue)
                                                End If

                                            End If

                                        End If

                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ecc(), SharePointDefinition.ResourceStrings.iif(), ex.Message)
                                    End Try

                                Next
                            Next

                        Else

                            ' On a cache hit the schema hashtable and pending-field list come from
                            ' the cache, and _columnAliases is not refilled. That is harmless only
                            ' because the cached batches are reused below rather than rebuilt.
                            Me.metadataSchemaHashTable = _cache._metadataSchemaHashTable
                            _pendingItems = _cache._excludedFields
                            cachable = True

                        End If

                        ' Each matched field adds one schema row and one result column, so unequal
                        ' counts mean a field failed midway. This is logged, no batches are built
                        ' for this call, and _batchIndex and _batchCount keep their previous
                        ' values.
                        If request.CollectResultType = RequestManagement.RequestResultType.DataRow AndAlso _resultTable.Columns.Count <> metadataSchemaTable.Rows.Count Then

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.iha(), SharePointDefinition.ResourceStrings.ecc(), SharePointDefinition.ResourceStrings.iig())

                        Else

                            'construct list items query
                            Dim listItemQueryXMLElement As New StringBuilder()


                            ' The pending-field count decides the layout: at most
                            ' _context.MaxRetries pending fields gives one batch with every field,
                            ' and more than that splits the pending fields across several batches.
                            _failedCount = _pendingItems.Count

                            ' Batches are rebuilt unless there was a cache hit: cachable is True
                            ' only there, and a hit can only happen for a non-DataRow request with
                            ' a cache present.
                            If _cache Is Nothing OrElse request.CollectResultType = RequestManagement.RequestResultType.DataRow OrElse Not cachable Then

                                If _failedCount > _context.MaxRetries Then


                                    For Each listItemField As String In metadataSchemaHashTable.Keys


                                        ' Non-pending fields are collected once and only go at the
                                        ' front of the first split batch, because
                                        ' customViewFieldSB is cleared after each flush.
                                        If Not _pendingItems.Contains(listItemField) Then
                                            listItemQueryXMLElement.Append(SharePointDefinition.ResourceStrings.fjt() & listItemField & SharePointDefinition.ResourceStrings.iih())

                                        End If
                                    Next


                                    If _failedCount > 0 Then

                                        Dim iListItemField As Integer = 0

                                        ' The initial capacity of 255 is only a starting size; the
                                        ' builder grows as fields are appended.
                                        Dim customViewFieldSB As New StringBuilder(listItemQueryXMLElement.ToString(), 255)


                                        Dim tempCounter As Integer = 0

                                        ' Example with MaxRetries 3 and pending A, B (alias b), C,
                                        ' D: A gives count 1, B and b give count 3, so "A B b" is
                                        ' flushed. C and D then end the list and flush "C D",
                                        ' giving two batches. The index only advances when a field
                                        ' is appended.
                                        While iListItemField < _failedCount

                                            Dim mappingValue As String = String.Empty

                                            Dim breakLimitReached As Boolean = False

                                            Dim iterationfield As String = _pendingItems(iListItemField)
                                            If _columnAliases.TryGetValue(iterationfield, mappingValue) Then
                                                ' An aliased field adds two entries, and the limit
                                                ' of 5 is checked before the append, so a batch at
                                                ' count 4 can reach 6. At 5 or more the field is
                                                ' held back, the batch is flushed, and the same
                                                ' field is retried with the counter at zero.
                                                If tempCounter < 5 Then

                                                    customViewFieldSB.Append(SharePointDefinition.ResourceStrings.fjt() & iterationfield & SharePointDefinition.ResourceStrings.iih())

                                                    customViewFieldSB.Append(SharePointDefinition.ResourceStrings.fjt() & mappingValue & SharePointDefinition.ResourceStrings.iih())

                                                    tempCounter += 2
                                                    iListItemField += 1
                                                Else
                                                    'break Limit reached
                                                    breakLimitReached = True
                                                End If

                                            Else
                                                customViewFieldSB.Append(SharePointDefinition.ResourceStrings.fjt() & iterationfield & SharePointDefinition.ResourceStrings.iih())

                                                tempCounter += 1
                                                iListItemField += 1

                                            End If

                                            ' A batch is flushed when its counter reaches
                                            ' MaxRetries, when every pending field has been
                                            ' consumed, or when an alias was held back. The
                                            ' retried alias always fits after the reset, so the
                                            ' loop keeps moving forward.
                                            If tempCounter >= _context.MaxRetries OrElse iListItemField >= _failedCount OrElse breakLimitReached Then
                                                _queryBatches.Add(customViewFieldSB.ToString())
                                                customViewFieldSB.Clear()
                                                tempCounter = 0
                                            End If

                                        End While

                                    End If

                                Else

                                    ' With few enough pending fields, every matched field goes
                                    ' into a single batch.
                                    For Each listItemField As String In metadataSchemaHashTable.Keys
                                        listItemQueryXMLElement.Append(SharePointDefinition.ResourceStrings.fjt() & listItemField & SharePointDefinition.ResourceStrings.iih())
                                    Next

                                    _queryBatches.Add(listItemQueryXMLElement.ToString())


                                End If

                                If _cache IsNot Nothing AndAlso request.CollectResultType = RequestManagement.RequestResultType.RawXml Then


                                    ' Parallel.Invoke with a single delegate simply runs
                                    ' RaiseCollect and waits for it before the method continues.
                                    Dim actions() As Action = {AddressOf collectContext.RaiseCollect}

                                    Parallel.Invoke(actions)

                                End If


                            Else
                                ' A cache hit reuses the cached field-name batches as they are,
                                ' keeping the same split as the earlier request.
                                _queryBatches = _cache._fieldNames
                            End If


                            ' These two fields drive the recursion in FetchBatch: each call sends
                            ' _queryBatches(_batchIndex) and the chain stops once the index
                            ' reaches _batchCount.
                            _batchIndex = 0
                            _batchCount = _queryBatches.Count

                        End If


                        _pagingElement = listElement(SharePointDefinition.ResourceStrings.hen())
                        ' Only the first matching tag is read; if the tag is missing, indexing
                        ' returns Nothing and the property access throws into the outer Catch.
                        _localeId = Convert.ToInt32(_pagingElement.GetElementsByTagName(SharePointDefinition.ResourceStrings.heo())(0).InnerXml)
                        _itemCount = Convert.ToInt32(_pagingElement.GetElementsByTagName(SharePointDefinition.ResourceStrings.hep())(0).InnerXml)

                        _webElement = listElement(SharePointDefinition.ResourceStrings.hes())

                        ' The name to strip from _currentUrl is the web element's child text when
                        ' a web element exists. Otherwise it is the parent folder of the list's
                        ' base URL attribute.
                        If _webElement IsNot Nothing Then
                            Dim listItemCollection As XmlElement = _webElement(SharePointDefinition.ResourceStrings.het())
                            If listItemCollection IsNot Nothing Then
                                _currentName = listItemCollection.InnerText
                            End If
                        Else
                            _currentName = SharePointConnection.GetParentFolder(listElement.Attributes(SharePointDefinition.ResourceStrings.ªΘ()).Value)

                        End If

                        ' A case-insensitive prefix match removes the name from _currentUrl, and
                        ' then one more leading character is removed if the remainder starts with
                        ' the Ψ string.
                        If _currentUrl.StartsWith(_currentName, StringComparison.InvariantCultureIgnoreCase) Then
                            _currentUrl = _currentUrl.Substring(_currentName.Length)
                            If _currentUrl.StartsWith(SharePointDefinition.ResourceStrings.Ψ()) Then
                                _currentUrl = _currentUrl.Substring(1)
                            End If
                        End If

                        ' SecurityElement.Escape replaces XML special characters in the URL so
                        ' that it cannot break the markup. Appending to InnerXml reparses the
                        ' whole content, so the text must stay well-formed together with
                        ' _closingTag.
                        _rootElement.InnerXml &= SharePointDefinition.ResourceStrings.hft() & System.Security.SecurityElement.Escape(_currentUrl) & SharePointDefinition.ResourceStrings.hfu() & _closingTag


                        Try

                            ' EndsWith is case-sensitive but LastIndexOf ignores case; because the
                            ' case-sensitive suffix match holds, the search always finds an
                            ' occurrence. The name is cut off and _baseUrl is appended in its
                            ' place instead of after it.
                            If request.Url.EndsWith(_currentName, StringComparison.InvariantCulture) Then
                                _contextName = request.Url.Remove(request.Url.LastIndexOf(_currentName, StringComparison.InvariantCultureIgnoreCase)) & _baseUrl
                            Else
                                _contextName = request.Url & _baseUrl
                            End If

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.iic(), SharePointDefinition.ResourceStrings.ecc(), SharePointDefinition.ResourceStrings.iii(), ex.Message)
                        End Try

                    Catch soapEx As SoapException

                        ' This SharePointException is thrown inside the outer Try, so the outer
                        ' Catch logs again, sleeps ten more seconds and wraps it a second time; a
                        ' SOAP failure here therefore waits twenty seconds in total.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.iic(), SharePointDefinition.ResourceStrings.ecc(), SharePointDefinition.ResourceStrings.iij(), soapEx.Detail.InnerText)
                        Thread.Sleep(10000)
                        Throw New SiteManagement.SharePointException(soapEx.Detail.InnerText, soapEx)

                    End Try

                    ' For DataRow requests both tables are grouped in one DataSet: the schema
                    ' table first, then the result table.
                    If request.CollectResultType = RequestManagement.RequestResultType.DataRow Then

                        _dataSet = New DataSet(SharePointDefinition.ResourceStrings.iik())
                        _dataSet.Tables.Add(metadataSchemaTable)
                        _dataSet.Tables.Add(_resultTable)

                    End If


                    ' Counters are reset before the first fetch so that this request does not
                    ' inherit error state from an earlier request on the same instance.
                    _attemptCount = 0
                    _errorBatchIndex = 0
                    FetchBatch(request)

                Catch ex As Exception

                    ' The details join the absolute URL, the relative URL, the trimmed current URL
                    ' and the query XML with one separator, so the log shows exactly which request
                    ' failed.
                    Dim errorDetails As String = request.Url & SharePointDefinition.ResourceStrings.iil() & request.RelativeUrl & SharePointDefinition.ResourceStrings.iil() & _currentUrl & SharePointDefinition.ResourceStrings.iil() & _queryElement.OuterXml
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.iic(), SharePointDefinition.ResourceStrings.ecc(), errorDetails)
                    Thread.Sleep(10000)
                    Throw New SiteManagement.SharePointException(SharePointDefinition.ResourceStrings.iim() & errorDetails, ex)

                End Try

            End Sub

            ''' <summary>
            ''' Sends the batch at _batchIndex with the shared query, query-option and view-field
            ''' nodes, then either recurses for the next batch or, after the last one, calls
            ''' CollectItems. Failures are logged with the batch number and query XML, and
            ''' _isCollecting is cleared.
            ''' </summary>
            Private Sub FetchBatch(ByVal request As IListItemPaging)

                ' This runs on every batch, and CollectListItems has already called it once, so
                ' the listener is notified before the first batch and again at the start of each
                ' batch.
                DirectCast(request, ICollectListener).OnPrepareCollect()

                Try

                    ' The same _batchElement2 node is reused for every request; only its contents
                    ' change to the current batch's field list.
                    _batchElement2.InnerXml = _queryBatches(_batchIndex)
                    Dim listGuid As Guid = request.ListGuid
                    Dim strListName As String = listGuid.ToString()
                    ' On a busy collection this returns without fetching. The batches already
                    ' received were merged by the callers further up the recursion.
                    If _context.IsCollectionBusy Then

                        Cancel()
                        Return

                    Else
                        ' The list is named by its GUID string. Each call sends the same
                        ' _queryElement and _rootElement and passes the number 30 as a string.
                        Dim xmlNode As XmlNode = _listsService.GetListItems(strListName, Nothing, _queryElement, _batchElement2, CStr(30), _rootElement, Nothing)


                        ' The index is advanced before the merge, so if MergeResult or a deeper
                        ' call fails, the logged _batchIndex is one past the batch that was
                        ' fetched.
                        _batchIndex += 1

                        ' This batch is merged before the next one is fetched, so results merge
                        ' from first batch to last. CollectItems runs after every batch has
                        ' merged. Recursion depth equals the batch count.
                        If _batchIndex < _batchCount Then

                            MergeResult(xmlNode)

                            FetchBatch(request)

                        ElseIf _batchIndex = _batchCount Then

                            MergeResult(xmlNode)

                            CollectItems(request)

                        End If
                    End If


                Catch ex As WebException

                    ' WebException and all other failures are logged and swallowed, not rethrown.
                    ' The enclosing frames have already merged their own results. A failing
                    ' MergeResult call is also caught by its own frame.
                    _isCollecting = False

                    ' The WebException status is logged on its own line so that timeouts and
                    ' connection failures can be told apart from server errors.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.dyp(), SharePointDefinition.ResourceStrings.ihd(), ex.Message)

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.dyp(), SharePointDefinition.ResourceStrings.ihd(), ex.Status.ToString())

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.dyp(), SharePointDefinition.ResourceStrings.ihd(), SharePointDefinition.ResourceStrings.ihe() & _errorBatchIndex & SharePointDefinition.ResourceStrings.ihf())

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.dyp(), SharePointDefinition.ResourceStrings.ihd(), SharePointDefinition.ResourceStrings.ihe() & _rootElement.InnerXml & SharePointDefinition.ResourceStrings.efj())

                    ' The failing batch's field XML is logged with the current _batchIndex so that
                    ' the exact request can be repeated by hand.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.iha(), SharePointDefinition.ResourceStrings.ihs(), _batchIndex, _batchElement2.InnerXml)


                Catch ex As Exception

                    ' Any other failure gets the same handling as a WebException but without the
                    ' status line; _isCollecting is cleared so that the rest of the collector can
                    ' see that collection stopped.
                    _isCollecting = False

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.dyp(), SharePointDefinition.ResourceStrings.ecc(), ex.Message)

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.dyp(), SharePointDefinition.ResourceStrings.ecc(), SharePointDefinition.ResourceStrings.ihe() & _errorBatchIndex & SharePointDefinition.ResourceStrings.ihf())

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.dyp(), SharePointDefinition.ResourceStrings.ecc(), SharePointDefinition.ResourceStrings.ihe() & _rootElement.InnerXml & SharePointDefinition.ResourceStrings.efj())

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.iha(), SharePointDefinition.ResourceStrings.ihs(), _batchIndex, _batchElement2.InnerXml)


                End Try

            End Sub

        End Class

    End Class
End Namespace
