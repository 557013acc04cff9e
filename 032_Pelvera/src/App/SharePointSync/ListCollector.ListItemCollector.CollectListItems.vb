' Processes one fully received page of list-item results. It reads the page's item count and
' next-page position, and rewrites the shared query root so the following request continues from
' that position. It then hands each item to the request's callbacks as raw nodes, parsed results
' or a one-row DataTable. The shared fields _batchIndex, _batchCount, _resultDocument,
' _rootElement and _isCollecting link this method to RequestNextBatch: when a further position
' exists the page state is reset and the next page is requested, otherwise the documents and
' service are released and the end state is reported. Suspension, cancellation, completion and
' unexpected failure each end through OnEndCollect followed by setting _completedEvent, releasing
' a caller waiting on that event.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports SharePointDefinition.ResourceStrings
Imports System.Threading
Imports System.Xml
Imports System.Net
Imports System.Web

Namespace App.SharePointSync


    Partial Public Class ListCollector
        Partial Private Class ListItemCollector
            Implements IDisposable

#Region " Private Declarations "
            ''' <summary>
            ''' When True, folder items are kept even if _includeAll is False; the folder filter
            ''' drops a folder only when both flags are False.
            ''' </summary>
            Private _collectAll As Boolean
            ''' <summary>
            ''' Cleared at the start of each page and again when the run finishes; this method never
            ''' reads it.
            ''' </summary>
            Private _dataElement As XmlElement

            ''' <summary>
            ''' The row being filled for the current item in DataRow mode; it is added to
            ''' _resultTable in the Finally block even when filling it failed part way.
            ''' </summary>
            Private _currentRow As DataRow

#End Region

#Region " Private Methods"
            ''' <summary>
            ''' Returns Nothing on every path; its work is done through the shared state and the
            ''' request callbacks. Nothing happens until _batchIndex has caught up with _batchCount,
            ''' so calls made while batches of the current page are still outstanding return at
            ''' once.
            ''' </summary>
            Private Function CollectListItems() As Object

                Try
                    ' Only a fully received page is processed; for example with three batches
                    ' expected, calls at indexes one and two fall through and only the third
                    ' proceeds.
                    If (_batchCount = _batchIndex) Then
                        _isCollecting2 = False
                        Dim resultElement As XmlElement = Nothing
                        Try
                            _dataElement = Nothing
                            resultElement = Me._resultDocument.DocumentElement.Item(DataElementName())
                            ' _attemptCount holds this page's item count and _errorBatchIndex
                            ' accumulates counts across pages, so after pages of 100 and 40 items
                            ' it reads 140, the position the error logs below report.
                            _attemptCount = CType(resultElement.Attributes(ItemCountAttribute()).Value, Integer)
                            _errorBatchIndex += _attemptCount
                            Dim agoLimitCondition As String
                            ' A next-position attribute means the server has more items; its
                            ' absence ends paging after this page.
                            If resultElement.HasAttribute(NextPositionAttribute()) Then
                                agoLimitCondition = resultElement.Attributes(NextPositionAttribute()).Value
                                ' Encoding and quoting let the position value be embedded in
                                ' markup; characters such as & or < would otherwise make the
                                ' InnerXml assignment fail to parse.
                                agoLimitCondition = HttpUtility.HtmlEncode(agoLimitCondition)
                                agoLimitCondition = StringFormat.DoubleQuotes($"{agoLimitCondition}")

                                agoLimitCondition = $"{PagingStartTag()}{agoLimitCondition}{PagingEndTag()}"

                                ' The query root is rebuilt from scratch: the paging element
                                ' replaces any previous content, then the escaped current URL and
                                ' the closing markup are appended, so the next RequestNextBatch
                                ' call starts from the returned position.
                                Me._rootElement.InnerXml = agoLimitCondition
                                Me._rootElement.InnerXml = Me._rootElement.InnerXml & $"{UrlStartTag()}{System.Security.SecurityElement.Escape(Me._currentUrl)}{UrlEndTag()}{Me._closingTag}"
                                _isCollecting = True
                            Else
                                _isCollecting = False
                            End If
                        Catch wex As System.Net.WebException
                            _isCollecting = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), CollectWebErrorLocation(), wex.Message)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), CollectWebErrorLocation(), wex.Status.ToString)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), CollectWebErrorLocation(), $"{LogDetailPrefix()}{Me._errorBatchIndex}{LogPositionSuffix()}")
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), CollectWebErrorLocation(), $"{LogDetailPrefix()}{Me._rootElement.InnerXml}{LogXmlSuffix()}")
                        Catch ex As System.Exception
                            _isCollecting = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), CollectErrorLocation(), ex.Message)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), CollectErrorLocation(), $"{LogDetailPrefix()}{Me._errorBatchIndex}{LogPositionSuffix()}")
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), CollectErrorLocation(), $"{LogDetailPrefix()}{Me._rootElement.InnerXml}{LogXmlSuffix()}")
                            Throw
                        End Try

                        If _batchCount = _batchIndex Then
                            Try
                                ' RawXml mode passes every child node through untouched, with no
                                ' folder filtering, each tagged with the page's item count as its
                                ' position.
                                If _request.CollectResultType = RequestResultType.RawXml Then
                                    For Each itemElement As XmlElement In resultElement.ChildNodes
                                        Dim agoListItemCollectResult As New CollectedNode(itemElement)
                                        With agoListItemCollectResult
                                            .ListItemCollectionPosition = Me._attemptCount
                                        End With

                                        _request.OnCollect(agoListItemCollectResult)
                                    Next
                                    ' Returning here still runs the Finally block below, so paging
                                    ' continues or ends exactly as in the other modes.
                                    Return Nothing
                                Else
                                    ' The web URL, list name, site and web values are declared
                                    ' outside the item loop and not reset per item, so an item
                                    ' lacking one of these attributes reports the value taken from
                                    ' an earlier item.
                                    Dim cameltolistname As String = String.Empty
                                    Dim agoListUrl As String = String.Empty
                                    Dim alistname As String = String.Empty
                                    Dim agoWebUrl As String = String.Empty
                                    Dim agositeid As String = String.Empty
                                    Dim agowebid As String = String.Empty

                                    Dim agoSkippedCount As Integer = 0
                                    ' The item ID is held as a string; assigning 0 stores "0",
                                    ' which is also what the fallback URL uses when an item has no
                                    ' ID attribute.
                                    Dim agoItemID As String = 0

                                    For Each itemElement As XmlElement In resultElement.ChildNodes
                                        agoListUrl = String.Empty
                                        cameltolistname = String.Empty
                                        Dim cisfolder As String = String.Empty
                                        agoItemID = 0
                                        Dim lqFolder As Boolean
                                        ' An item is a folder only when its object-type value ends
                                        ' with the folder suffix; both remaining branches yield
                                        ' False, so items without that attribute are treated as
                                        ' ordinary items.
                                        If itemElement.HasAttribute(ObjectTypeAttribute()) Then
                                            Dim agoString As String = itemElement.Attributes(ObjectTypeAttribute()).Value
                                            lqFolder = agoString.EndsWith(FolderTypeSuffix())
                                        ElseIf itemElement.HasAttribute(FolderCheckAttribute()) Then
                                            lqFolder = Not (itemElement.HasAttribute(FolderCheckAttribute()))
                                        Else
                                            lqFolder = False
                                        End If
                                        If itemElement.HasAttribute(ItemIdAttribute()) Then
                                            agoItemID = itemElement.Attributes(ItemIdAttribute()).Value
                                        End If

                                        If itemElement.HasAttribute(SiteIdAttribute()) Then
                                            agositeid = itemElement.Attributes(SiteIdAttribute()).Value
                                            ' Keeps the text starting two characters past the
                                            ' separator's position; if the separator is absent,
                                            ' IndexOf returns -1 and only the first character is
                                            ' dropped.
                                            agositeid = agositeid.Substring(agositeid.IndexOf(ValueSeparator()) + 2)
                                        End If

                                        If itemElement.HasAttribute(WebIdAttribute()) Then
                                            agowebid = itemElement.Attributes(WebIdAttribute()).Value
                                            agowebid = agowebid.Substring(agowebid.IndexOf(ValueSeparator()) + 2)
                                        End If
                                        If itemElement.HasAttribute(WebUrlAttribute()) Then
                                            agoWebUrl = itemElement.Attributes(WebUrlAttribute()).Value
                                            ' Keeps the text after the first comma, so "abc,def"
                                            ' becomes "def"; with no comma IndexOf is -1 and the
                                            ' whole value is kept.
                                            agoWebUrl = agoWebUrl.Substring(agoWebUrl.IndexOf(","c) + 1)
                                        End If
                                        If itemElement.HasAttribute(ListNameAttribute()) Then
                                            alistname = itemElement.Attributes(ListNameAttribute()).Value
                                            alistname = alistname.Substring(alistname.IndexOf(","c) + 1)
                                        End If
                                        ' Each dropped folder is counted so that positions
                                        ' reported for later items in this page can be adjusted.
                                        If Not _collectAll AndAlso lqFolder AndAlso Not _includeAll Then
                                            agoSkippedCount += 1
                                        Else
                                            If itemElement.HasAttribute(ItemUrlAttribute()) Then
                                                agoListUrl = itemElement.Attributes(ItemUrlAttribute()).Value
                                                ' The URL keeps only the part after the first '#',
                                                ' prefixed with the path separator, and the name
                                                ' defaults to its last segment; for
                                                ' "abc#dir/file.txt" the name becomes "file.txt".
                                                agoListUrl = $"{PathSeparator()}{agoListUrl.Substring(agoListUrl.IndexOf("#"c) + 1)}"
                                                cameltolistname = agoListUrl.Substring(agoListUrl.LastIndexOf("/"c) + 1)
                                            End If
                                            ' A file-leaf value overrides the name taken from the
                                            ' URL; when it ends with the special suffix the
                                            ' display name is taken from title, link title,
                                            ' display name or base name in that order, and only if
                                            ' none exist is the name itself replaced from the
                                            ' lookup attribute.
                                            If itemElement.HasAttribute(FileLeafAttribute()) Then
                                                cameltolistname = itemElement.Attributes(FileLeafAttribute()).Value
                                                cameltolistname = cameltolistname.Substring(cameltolistname.IndexOf("#"c) + 1)
                                                If cameltolistname.EndsWith(SpecialNameSuffix(), StringComparison.InvariantCultureIgnoreCase) Then
                                                    If itemElement.HasAttribute(TitleAttribute()) Then
                                                        cisfolder = itemElement.Attributes(TitleAttribute()).Value

                                                    ElseIf itemElement.HasAttribute(LinkTitleAttribute()) Then
                                                        cisfolder = itemElement.Attributes(LinkTitleAttribute()).Value
                                                    ElseIf itemElement.HasAttribute(DisplayNameAttribute()) Then
                                                        cisfolder = itemElement.Attributes(DisplayNameAttribute()).Value
                                                    ElseIf itemElement.HasAttribute(BaseNameAttribute()) Then
                                                        cisfolder = itemElement.Attributes(BaseNameAttribute()).Value
                                                    ElseIf itemElement.HasAttribute(LookupNameAttribute()) Then
                                                        cameltolistname = itemElement.Attributes(LookupNameAttribute()).Value
                                                        cameltolistname = cameltolistname.Substring(cameltolistname.IndexOf(","c) + 1)
                                                    End If
                                                End If
                                            Else

                                                ' Without a file-leaf value the name comes from the
                                                ' first attribute present in this fixed order; link
                                                ' title, base name and title also set the display
                                                ' name, while the others leave it to the fallback
                                                ' below.
                                                If itemElement.HasAttribute(LinkTitleAttribute()) Then
                                                    cisfolder = itemElement.Attributes(LinkTitleAttribute()).Value
                                                    cameltolistname = cisfolder

                                                ElseIf itemElement.HasAttribute(DisplayNameAttribute()) Then
                                                    cameltolistname = itemElement.Attributes(DisplayNameAttribute()).Value

                                                ElseIf itemElement.HasAttribute(BaseNameAttribute()) Then
                                                    cameltolistname = itemElement.Attributes(BaseNameAttribute()).Value
                                                    cisfolder = cameltolistname

                                                ElseIf itemElement.HasAttribute(TitleAttribute()) Then
                                                    cameltolistname = itemElement.Attributes(TitleAttribute()).Value
                                                    cisfolder = cameltolistname

                                                ElseIf itemElement.HasAttribute(NameAttribute()) Then
                                                    cameltolistname = itemElement.Attributes(NameAttribute()).Value
                                                ElseIf itemElement.HasAttribute(FileNameAttribute()) Then
                                                    cameltolistname = itemElement.Attributes(FileNameAttribute()).Value
                                                ElseIf itemElement.HasAttribute(SiteIdAttribute()) Then
                                                    cameltolistname = itemElement.Attributes(SiteIdAttribute()).Value
                                                    cameltolistname = cameltolistname.Substring(cameltolistname.IndexOf("#"c) + 1)
                                                ElseIf itemElement.HasAttribute(LookupTitleAttribute()) Then
                                                    cameltolistname = itemElement.Attributes(LookupTitleAttribute()).Value
                                                    cameltolistname = cameltolistname.Substring(cameltolistname.IndexOf(","c) + 1)
                                                End If
                                            End If

                                            ' An empty display name falls back to the item name,
                                            ' so after this step the two are empty only together.
                                            If String.IsNullOrEmpty(cisfolder) Then
                                                cisfolder = cameltolistname
                                            End If

                                            ' Items without a URL attribute get one built from the
                                            ' base URL and item ID; an ID of 7 gives _baseUrl, the
                                            ' separator, 7 and the suffix.
                                            If String.IsNullOrEmpty(agoListUrl) Then
                                                agoListUrl = $"{_baseUrl}{PathSeparator()}{agoItemID}{ItemUrlSuffix()}"
                                            End If
                                            ' A folder with no usable name is logged as a warning
                                            ' and dropped; Continue For also skips the busy check
                                            ' at the bottom of the loop for this item.
                                            If lqFolder AndAlso String.IsNullOrEmpty(cameltolistname) AndAlso String.IsNullOrEmpty(cisfolder) Then
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(WarningModuleName(), CollectItemsLocation(), MissingNameMessage(), agoListUrl, Me._currentUrl)
                                                Continue For
                                            End If

                                            Dim agoListItemCollectResult As New CollectResultData(cameltolistname, cisfolder, agoListUrl, agoItemID, agoWebUrl, alistname, agositeid, agowebid, lqFolder)
                                            With agoListItemCollectResult
                                                .ConnectionId = _delayMilliseconds
                                                .AvailableCount = _batchSize
                                                .PagingInfo = _contextName
                                                ' The position subtracts folders skipped so far in
                                                ' this page, so a page of 100 items with 3 folders
                                                ' skipped before this item reports 97.
                                                .ListItemCollectionPosition = _attemptCount - agoSkippedCount
                                                ' Tells the receiver whether another page will be
                                                ' requested after this one.
                                                .HasMoreDataExist = _isCollecting
                                                .Node = itemElement
                                            End With
                                            ' Folder-only requests route ordinary items to
                                            ' OnIgnore; otherwise the result type picks the
                                            ' delivery, and a type matching none of these branches
                                            ' delivers nothing.
                                            If _request.CollectFolderOnly AndAlso lqFolder = False Then
                                                _request.OnIgnore(agoListItemCollectResult)
                                                Continue For
                                            ElseIf _request.CollectResultType = RequestResultType.ParsedXml Then
                                                _request.OnCollect(agoListItemCollectResult)
                                            ElseIf _request.CollectResultType = RequestResultType.DataRow Then
                                                Try
                                                    ' _resultTable only ever carries the current item:
                                                    ' earlier rows are removed before a new one is
                                                    ' built, so a receiver must read the row during its
                                                    ' OnCollect call.
                                                    If Me._resultTable.Rows.Count = 1 Then
                                                        Me._resultTable.Rows.RemoveAt(0)
                                                    Else

                                                        Me._resultTable.Rows.Clear()
                                                    End If


                                                    Me._currentRow = Me._resultTable.NewRow

                                                    For Each fieldElement As XmlElement In _clonedViewNode
                                                        Dim attributeName As String =
                                                            HttpUtility.HtmlDecode(AttributePrefix() & fieldElement.Attributes(FieldNameAttribute()).Value.Trim)
                                                        Try
                                                            If itemElement.HasAttribute(attributeName) Then
                                                                Dim fieldName As String = fieldElement.Attributes(FieldNameAttribute()).Value
                                                                ' The schema table maps field names to type names;
                                                                ' the type decides whether the value needs its
                                                                ' separator-prefixed part removed.
                                                                Dim fieldType As String = CStr(metadataSchemaHashTable(fieldName))

                                                                Select Case fieldType
                                                                    Case DateTimeTypeName(), LookupTypeName(), UserTypeName(), LookupMultiTypeName(), UserMultiTypeName()
                                                                        Dim fieldValue As String = itemElement.Attributes(attributeName).Value

                                                                        ' Date, lookup and user values keep only the text
                                                                        ' after the separator; values without one are stored
                                                                        ' unchanged.
                                                                        If fieldValue.IndexOf(ValueSeparator()) >= 0 Then
                                                                            fieldValue =
                                                                                fieldValue.Substring(fieldValue.IndexOf(ValueSeparator()) + 2)

                                                                            Me._currentRow(fieldName) = fieldValue
                                                                        Else
                                                                            Me._currentRow(fieldName) = fieldValue
                                                                        End If

                                                                        If fieldType = DateTimeTypeName() Then
                                                                            ' Dates are parsed in the culture given by _localeId
                                                                            ' with user overrides disabled and written back
                                                                            ' using that culture's format info as the format
                                                                            ' provider, which yields its general date and time
                                                                            ' pattern and replaces the value stored just above.
                                                                            Dim agoCultureInfo As New System.Globalization.CultureInfo(Me._localeId, False)
                                                                            Dim agoDateTime As DateTime =
                                                                                DateParser.ConvertToDateTime(fieldValue,
                                                                                                             agoCultureInfo)
                                                                            Me._currentRow(fieldName) =
                                                                                agoDateTime.ToString(agoCultureInfo.
                                                                                    DateTimeFormat)
                                                                        End If
                                                                    Case Else
                                                                        Me._currentRow(fieldName) = itemElement.Attributes(attributeName).Value
                                                                End Select
                                                            Else
                                                                ' Fields the item lacks are set to an empty string
                                                                ' rather than left at the column's default.
                                                                Me._currentRow(fieldElement.Attributes(FieldNameAttribute()).Value) = ""
                                                            End If
                                                        Catch agoex As System.Exception
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), FieldValueErrorLocation(),
                                                                                                     agoex.Message)
                                                        End Try
                                                    Next
                                                Catch agoex As System.Exception
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), DataRowErrorLocation(), agoex.Message)
                                                Finally
                                                    ' The row is added and delivered even after a
                                                    ' failure, so the receiver can get a partly filled
                                                    ' row.
                                                    Me._resultTable.Rows.Add(Me._currentRow)
                                                    agoListItemCollectResult.MetadataSchemaTable = Me._dataSet
                                                    _request.OnCollect(agoListItemCollectResult)
                                                End Try
                                            End If
                                        End If

                                        ' When the context reports busy, the remaining items are
                                        ' abandoned and _isCollecting is cleared so the Finally
                                        ' block ends the run as cancelled rather than requesting
                                        ' another page.
                                        If _context.IsCollectionBusy Then
                                            _isCollecting = False
                                            Exit For
                                        End If
                                    Next
                                End If
                            Catch ex As System.Exception
                                ' Item-processing failures are logged without rethrowing; the
                                ' Finally block still decides whether to continue or end.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), CollectResultErrorLocation(), ex.Message)
                            Finally
                                ' A pending correlation suspends the run before any further page
                                ' is requested, even if more data exists.
                                If _context.IsCorrelationPending Then
                                    _collecting = False
                                    _request.OnEndCollect(ListItemCollectState.EndBySuspend)
                                    _completedEvent.Set()
                                Else
                                    'Resume List Item Data collect from last position
                                    If _isCollecting Then
                                        ' Resetting the batch counter and clearing the result
                                        ' document prepare the shared state for RequestNextBatch;
                                        ' _startedAt is restarted too, so the timing covers only
                                        ' the latest page.
                                        _batchIndex = 0
                                        Me._resultDocument.RemoveAll()
                                        _startedAt = DateTime.Now
                                        RequestNextBatch()
                                    Else
                                        ' With no further page, the service and all query and
                                        ' result documents are released.
                                        If _listsService IsNot Nothing Then
                                            _listsService.Dispose()
                                            _listsService = Nothing
                                        End If
                                        _queryDocument = Nothing
                                        _resultDocument = Nothing
                                        _schemaDocument = Nothing
                                        _rootElement = Nothing
                                        _dataElement = Nothing
                                        _batchElement = Nothing

                                        Dim endTime As DateTime = DateTime.Now
                                        Dim elapsed As TimeSpan = endTime.Subtract(_startedAt)
                                        _collecting = False
                                        ' Busy at this point means the item loop was broken early,
                                        ' so the end state is cancel; otherwise paging ran out and
                                        ' the run is complete.
                                        If _context.IsCollectionBusy Then
                                            _request.OnEndCollect(ListItemCollectState.EndByCancel)
                                        Else
                                            _request.OnEndCollect(ListItemCollectState.EndByComplete)
                                        End If
                                        _completedEvent.Set()

                                    End If

                                End If
                            End Try
                        End If
                    End If
                Catch ex As System.Exception
                    ' Exceptions rethrown from the page-reading block, or raised outside the inner
                    ' handlers, arrive here; the end notification is guarded so its own failure is
                    ' logged without hiding the original error, which is logged afterwards.
                    Try
                        _collecting = False
                        _request.OnEndCollect(ListItemCollectState.EndByError)
                        _completedEvent.Set()
                    Catch innerEx As System.Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), CollectItemsLocation(), EndByErrorMessage(), EndCollectFailedMessage(), innerEx.Message)
                    End Try
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName(), CollectItemsLocation(), EndByErrorMessage(), ex.Message)
                End Try

            End Function
#End Region

        End Class
    End Class
End Namespace
