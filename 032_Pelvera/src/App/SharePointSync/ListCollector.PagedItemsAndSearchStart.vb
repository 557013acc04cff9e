' Pages list items out of SharePoint list web-service results, turns each returned row into a
' collected result for the caller, and runs asynchronous search queries. CollectItems reads the
' page held in _resultDocument, writes the next-page position into the query's root element, and
' hands rows to the IListItemPaging callbacks. It then either calls FetchBatch for another page or
' releases its state and reports how collection ended. MergeNodes fills _resultDocument under
' _syncRoot, and ClientContext2 checks whether a new request matches the one in progress.
' MembershipLoader sends a query to the enterprise or standard query service and blocks RunSearch
' on an AutoResetEvent until it is signalled.
Imports System.Threading
Imports System.Web
Imports System.Xml
Imports SearchQueries
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SharePoint.Remoting.SiteDataManagement
Imports Pelvera.SharePoint.Remoting.ViewManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text

Namespace App.SharePointSync
    Partial Public Class ListCollector

#Region " Private Nested Classes "

        Partial Private Class ListItemCollector
            Implements IDisposable
            ''' <summary>
            ''' Holds the SiteData service object; Dispose releases it along with the lists and
            ''' views services.
            ''' </summary>
            Private _siteDataService As SiteData

            ''' <summary>
            ''' Handles one page once every batch request for it has answered, that is when
            ''' _batchCount equals _batchIndex. The shared state it reads and rewrites
            ''' (_resultDocument, _rootElement, _errorBatchIndex, _isCollecting) carries paging from
            ''' one call to the next. So the paging step runs before rows are handed out, and the
            ''' decision to fetch again or finish comes last, in the Finally. The Object result is
            ''' never assigned, so callers get Nothing. Outcomes reach them only through the Args
            ''' callbacks.
            ''' </summary>
            Private Function CollectItems(ByVal Args As IListItemPaging) As Object
                Dim itemsElement As XmlElement = Nothing
                Dim itemsFailed As Boolean = False
                Try
                    ' While batches are still outstanding nothing happens; a later call, made when
                    ' the counts are equal, does the work.
                    If _batchCount = _batchIndex Then
                        _isCollecting2 = False
                        Try
                            _dataElement = Nothing
                            itemsElement = _resultDocument.DocumentElement(ResourceStrings.LogMessages.ListItemsElementName())
                            ' _attemptCount is this page's row count and _errorBatchIndex the
                            ' running total across pages. For pages of 100 and 37 rows the total
                            ' reads 100 and then 137, and that total is what the error log and
                            ' OnPrepareCollect receive.
                            _attemptCount = CInt(itemsElement.Attributes(ResourceStrings.LogMessages.ItemCountAttribute()).Value)
                            _errorBatchIndex += _attemptCount

                            ' A next-page position attribute means the server has more rows. Its
                            ' value is HTML-encoded and quoted before it goes into the paging
                            ' markup, so characters in the token cannot break the query XML. The
                            ' current URL is escaped the same way before the query options are
                            ' closed with _closingTag. _isCollecting then tells the Finally block
                            ' below to request another page.
                            If itemsElement.HasAttribute(ResourceStrings.LogMessages.PositionNextAttribute()) Then
                                Dim ListGuid = itemsElement.Attributes(ResourceStrings.LogMessages.PositionNextAttribute()).Value
                                ListGuid = HttpUtility.HtmlEncode(ListGuid)
                                ListGuid = StringFormat.DoubleQuotes("" & ListGuid & "")
                                ListGuid = ResourceStrings.LogMessages.PagingPrefix() & ListGuid & ResourceStrings.LogMessages.PagingSuffix()
                                _rootElement.InnerXml = ListGuid
                                With _rootElement
                                    .InnerXml = .InnerXml & ResourceStrings.LogMessages.QueryOptionsSeparator() & System.Security.SecurityElement.Escape(_currentUrl) & ResourceStrings.LogMessages.QueryOptionsClosing() & _closingTag
                                End With
                                _isCollecting = True
                            Else
                                _isCollecting = False
                            End If
                        Catch ex As System.Net.WebException
                            _isCollecting = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.WebErrorSource(), ex.Message)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.WebErrorSource(), ex.Status.ToString())
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.WebErrorSource(), ResourceStrings.LogMessages.BatchDetailPrefix() & CStr(_errorBatchIndex) & ResourceStrings.LogMessages.BatchDetailSuffix())
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.WebErrorSource(), ResourceStrings.LogMessages.BatchDetailPrefix() & _rootElement.InnerXml & ResourceStrings.LogMessages.QueryDetailSuffix())
                        Catch ex As Exception
                            _isCollecting = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.CollectErrorSource(), ex.Message)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.CollectErrorSource(), ResourceStrings.LogMessages.BatchDetailPrefix() & CStr(_errorBatchIndex) & ResourceStrings.LogMessages.BatchDetailSuffix())
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.CollectErrorSource(), ResourceStrings.LogMessages.BatchDetailPrefix() & _rootElement.InnerXml & ResourceStrings.LogMessages.QueryDetailSuffix())
                            Throw
                        End Try

                        If _batchCount = _batchIndex Then
                            Try
                                ' Rows go out in one of three shapes chosen by
                                ' Args.CollectResultType: raw elements, parsed results, or parsed
                                ' results backed by a data row.
                                If Args.CollectResultType = RequestResultType.RawXml Then
                                    ' Each row element is handed over unparsed; Index here is the
                                    ' page's row count, not the row's position.
                                    For Each list As XmlElement In itemsElement.ChildNodes
                                        Dim roi = New CollectedNode(list)
                                        roi.Index = _attemptCount
                                        Args.OnCollect(roi)
                                    Next
                                Else
                                    Dim itemURL As String = String.Empty
                                    Dim objGuidInList As String = String.Empty
                                    Dim itemIndex As Integer = 0
                                    Dim s_itemIndex As String = CStr(0)
                                    Dim itemSPSGuid As String
                                    Dim isFolder As Boolean
                                    Dim urlInList As String

                                    ' The progress listener learns the running total before any
                                    ' row of this page arrives.
                                    CType(Args, ICollectProgress).OnPrepareCollect(_errorBatchIndex)
                                    For Each list As XmlElement In itemsElement.ChildNodes
                                        ' Per-row values are reset so nothing carries over from
                                        ' the previous row; the item id stays "0" when the row has
                                        ' none.
                                        objGuidInList = String.Empty
                                        itemURL = String.Empty
                                        urlInList = String.Empty
                                        s_itemIndex = CStr(0)
                                        ' A type attribute ending in the folder suffix marks a
                                        ' folder; a row with neither the type nor the folder-flag
                                        ' attribute counts as an item.
                                        If list.HasAttribute(ResourceStrings.LogMessages.ObjectTypeAttribute()) Then
                                            itemSPSGuid = list.Attributes(ResourceStrings.LogMessages.ObjectTypeAttribute()).Value
                                            isFolder = itemSPSGuid.EndsWith(ResourceStrings.LogMessages.FolderTypeSuffix())
                                        ElseIf list.HasAttribute(ResourceStrings.LogMessages.FolderFlagAttribute()) Then
                                            isFolder = (Not list.HasAttribute(ResourceStrings.LogMessages.FolderFlagAttribute()))
                                        Else
                                            isFolder = False
                                        End If

                                        If list.HasAttribute(ResourceStrings.LogMessages.ItemIdAttribute()) Then
                                            s_itemIndex = list.Attributes(ResourceStrings.LogMessages.ItemIdAttribute()).Value
                                        End If

                                        ' Folders pass only when _collectAll or _includeAll is
                                        ' set. A skipped folder bumps itemIndex, which lowers the
                                        ' Index of every later row. With 50 rows on the page and
                                        ' two folders skipped before a row, that row gets Index
                                        ' 48.
                                        If _collectAll OrElse (Not isFolder) OrElse _includeAll Then
                                            ' The file reference keeps only the text after its
                                            ' first '#', prefixed with the path separator, and its
                                            ' last path segment becomes the item URL. For
                                            ' "7;#Docs/Sub/a.txt", urlInList is the separator plus
                                            ' "Docs/Sub/a.txt" and itemURL is "a.txt". Without a
                                            ' '#', IndexOf gives -1, so the whole value is kept.
                                            If list.HasAttribute(ResourceStrings.LogMessages.FileRefAttribute()) Then
                                                urlInList = list.Attributes(ResourceStrings.LogMessages.FileRefAttribute()).Value
                                                urlInList = ResourceStrings.LogMessages.PathSeparator() & urlInList.Substring(urlInList.IndexOf("#"c) + 1)
                                                itemURL = urlInList.Substring(urlInList.LastIndexOf("/"c) + 1)
                                            End If
                                            ' An encoded URL, when present, replaces the name
                                            ' taken from the file reference. If it ends in the
                                            ' folder URL suffix, the identifier comes from the
                                            ' first of unique id, guid, server URL or doc id that
                                            ' exists. Failing those, a link value replaces itemURL
                                            ' with the text after its first comma.
                                            If list.HasAttribute(ResourceStrings.LogMessages.EncodedUrlAttribute()) Then
                                                itemURL = list.Attributes(ResourceStrings.LogMessages.EncodedUrlAttribute()).Value
                                                itemURL = itemURL.Substring(itemURL.IndexOf("#"c) + 1)
                                                If itemURL.EndsWith(ResourceStrings.LogMessages.FolderUrlSuffix(), StringComparison.InvariantCultureIgnoreCase) Then
                                                    If list.HasAttribute(ResourceStrings.LogMessages.UniqueIdAttribute()) Then
                                                        objGuidInList = list.Attributes(ResourceStrings.LogMessages.UniqueIdAttribute()).Value
                                                    ElseIf list.HasAttribute(ResourceStrings.LogMessages.GuidAttribute()) Then
                                                        objGuidInList = list.Attributes(ResourceStrings.LogMessages.GuidAttribute()).Value
                                                    ElseIf list.HasAttribute(ResourceStrings.LogMessages.ServerUrlAttribute()) Then
                                                        objGuidInList = list.Attributes(ResourceStrings.LogMessages.ServerUrlAttribute()).Value
                                                    ElseIf list.HasAttribute(ResourceStrings.LogMessages.DocIdAttribute()) Then
                                                        objGuidInList = list.Attributes(ResourceStrings.LogMessages.DocIdAttribute()).Value
                                                    ElseIf list.HasAttribute(ResourceStrings.LogMessages.LinkAttribute()) Then
                                                        itemURL = list.Attributes(ResourceStrings.LogMessages.LinkAttribute()).Value
                                                        itemURL = itemURL.Substring(itemURL.IndexOf(","c) + 1)
                                                    End If
                                                End If
                                            Else
                                                ' Without an encoded URL, the first attribute found
                                                ' in this order supplies the item URL: guid, server
                                                ' URL, doc id, unique id, title, name, file leaf ref
                                                ' (after '#'), URL field (after the first comma).
                                                ' Any name taken from the file reference is
                                                ' overwritten when one exists. Guid, doc id and
                                                ' unique id also become the identifier.
                                                If list.HasAttribute(ResourceStrings.LogMessages.GuidAttribute()) Then
                                                    objGuidInList = list.Attributes(ResourceStrings.LogMessages.GuidAttribute()).Value
                                                    itemURL = objGuidInList
                                                ElseIf list.HasAttribute(ResourceStrings.LogMessages.ServerUrlAttribute()) Then
                                                    itemURL = list.Attributes(ResourceStrings.LogMessages.ServerUrlAttribute()).Value
                                                ElseIf list.HasAttribute(ResourceStrings.LogMessages.DocIdAttribute()) Then
                                                    itemURL = list.Attributes(ResourceStrings.LogMessages.DocIdAttribute()).Value
                                                    objGuidInList = itemURL
                                                ElseIf list.HasAttribute(ResourceStrings.LogMessages.UniqueIdAttribute()) Then
                                                    itemURL = list.Attributes(ResourceStrings.LogMessages.UniqueIdAttribute()).Value
                                                    objGuidInList = itemURL
                                                ElseIf list.HasAttribute(ResourceStrings.LogMessages.TitleAttribute()) Then
                                                    itemURL = list.Attributes(ResourceStrings.LogMessages.TitleAttribute()).Value
                                                ElseIf list.HasAttribute(ResourceStrings.LogMessages.NameAttribute()) Then
                                                    itemURL = list.Attributes(ResourceStrings.LogMessages.NameAttribute()).Value
                                                ElseIf list.HasAttribute(ResourceStrings.LogMessages.FileLeafRefAttribute()) Then
                                                    itemURL = list.Attributes(ResourceStrings.LogMessages.FileLeafRefAttribute()).Value
                                                    itemURL = itemURL.Substring(itemURL.IndexOf("#"c) + 1)
                                                ElseIf list.HasAttribute(ResourceStrings.LogMessages.UrlFieldAttribute()) Then
                                                    itemURL = list.Attributes(ResourceStrings.LogMessages.UrlFieldAttribute()).Value
                                                    itemURL = itemURL.Substring(itemURL.IndexOf(","c) + 1)
                                                End If
                                            End If
                                            ' The identifier falls back to the item URL. The list
                                            ' path falls back to base URL, separator, item id and
                                            ' suffix, so a row without a file reference still gets
                                            ' a path built from its id.
                                            If String.IsNullOrEmpty(objGuidInList) Then
                                                objGuidInList = itemURL
                                            End If

                                            If String.IsNullOrEmpty(urlInList) Then
                                                urlInList = _baseUrl & ResourceStrings.LogMessages.PathSeparator() & s_itemIndex & ResourceStrings.LogMessages.ItemPathSuffix()
                                            End If
                                            ' A folder with neither URL nor identifier cannot be
                                            ' addressed, so it is logged with its path and
                                            ' skipped. Unlike a filtered folder it leaves
                                            ' itemIndex unchanged, and the busy check below is not
                                            ' reached for it.
                                            If isFolder AndAlso (String.IsNullOrEmpty(itemURL) AndAlso String.IsNullOrEmpty(
                                                objGuidInList)) Then
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.CollectorCategory(), ResourceStrings.LogMessages.CollectWarningSource(),
                                                                                         ResourceStrings.LogMessages.MissingFolderUrlMessage(), urlInList, _currentUrl)
                                                Continue For
                                            End If
                                            ' AdditionalInfo tells the receiver whether another
                                            ' page will follow. Data keeps the raw row element for
                                            ' receivers that need fields not copied out.
                                            Dim roi = New CollectResultData(itemURL, objGuidInList, urlInList, s_itemIndex,
                                                                            isFolder)
                                            roi.DelayMilliseconds = _delayMilliseconds
                                            roi.BatchSize = _batchSize
                                            roi.ContextName = _contextName
                                            roi.Index = _attemptCount - itemIndex
                                            roi.AdditionalInfo = _isCollecting
                                            roi.Data = list
                                            If Args.CollectResultType = RequestResultType.ParsedXml Then
                                                Args.OnCollect(roi)
                                            ElseIf Args.CollectResultType = RequestResultType.DataRow Then
                                                ' The table is reused for one row at a time: the
                                                ' previous row is removed, so after each add it
                                                ' holds just the current row. The same _dataSet is
                                                ' handed out for every row, so a receiver must copy
                                                ' values before the next row replaces them.
                                                Try
                                                    If (_resultTable.Rows.Count = 1) Then
                                                        _resultTable.Rows.RemoveAt(0)
                                                    Else
                                                        _resultTable.Rows.Clear()
                                                    End If
                                                    _currentRow = _resultTable.NewRow
                                                    ' Each view field is read from the row attribute
                                                    ' named by the field-attribute prefix plus the
                                                    ' trimmed, HTML-decoded field name. An absent
                                                    ' attribute leaves an empty string in the column.
                                                    For Each tt As XmlElement In _clonedViewNode
                                                        Dim ttAttrName As String = HttpUtility.HtmlDecode(ResourceStrings.LogMessages.FieldAttributePrefix() & tt.Attributes(ResourceStrings.LogMessages.FieldNameAttribute()).Value.Trim)
                                                        Try
                                                            If list.HasAttribute(ttAttrName) Then
                                                                Dim fname = CStr(tt.Attributes(ResourceStrings.LogMessages.FieldNameAttribute()).Value)
                                                                ' Field types come from metadataSchemaHashTable. For
                                                                ' date, lookup and user types, the value is cut two
                                                                ' characters past the start of the lookup separator,
                                                                ' so only the part after it remains. Values without
                                                                ' the separator are stored whole.
                                                                Dim ftype = CStr(metadataSchemaHashTable(fname))
                                                                If ftype = ResourceStrings.LogMessages.DateTimeFieldType() OrElse ftype = ResourceStrings.LogMessages.LookupFieldType() OrElse ftype = ResourceStrings.LogMessages.UserFieldType() OrElse ftype = ResourceStrings.LogMessages.LookupMultiFieldType() OrElse ftype = ResourceStrings.LogMessages.UserMultiFieldType() Then
                                                                    Dim tval = list.Attributes(ttAttrName).Value
                                                                    If tval.IndexOf(ResourceStrings.LogMessages.LookupValueSeparator()) >= 0 Then
                                                                        tval = tval.Substring(tval.IndexOf(ResourceStrings.LogMessages.LookupValueSeparator()) + 2)
                                                                        _currentRow(fname) = tval
                                                                    Else
                                                                        _currentRow(fname) = tval
                                                                    End If
                                                                    ' Dates are then parsed with the culture of
                                                                    ' _localeId and stored back as text in that
                                                                    ' culture's general format, so the column holds a
                                                                    ' culture-formatted string.
                                                                    If ftype = ResourceStrings.LogMessages.DateTimeFieldType() Then
                                                                        Dim parsedDate As Date
                                                                        Dim ci As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(_localeId, False)
                                                                        parsedDate = DateParser.GetDateTime(tval, ci)
                                                                        _currentRow(fname) = parsedDate.ToString(ci.DateTimeFormat)
                                                                    End If
                                                                Else
                                                                    _currentRow(fname) = list.Attributes(ttAttrName).Value
                                                                End If
                                                            Else
                                                                _currentRow(CStr(tt.Attributes(ResourceStrings.LogMessages.FieldNameAttribute()).Value)) = ""
                                                            End If
                                                        Catch exInner As Exception
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.FieldValueErrorSource(), exInner.Message)
                                                        End Try
                                                    Next
                                                Catch ex As Exception
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.DataRowErrorSource(), ex.Message)
                                                Finally
                                                    ' Adding and delivering in Finally means a failure
                                                    ' while filling the row still hands over a partly
                                                    ' filled row instead of dropping it.
                                                    _resultTable.Rows.Add(_currentRow)
                                                    roi.ResultSet = _dataSet
                                                    Args.OnCollect(roi)
                                                End Try
                                            End If
                                        Else
                                            itemIndex += 1
                                        End If
                                        ' A busy collection context stops this page early and
                                        ' clears _isCollecting. Unless a failure or a pending
                                        ' correlation comes first, the Finally then reports
                                        ' EndByCancel instead of fetching more pages.
                                        If _context.IsCollectionBusy Then
                                            _isCollecting = False
                                            Exit For
                                        End If
                                    Next
                                End If
                            Catch ex As Exception
                                ' A failure while handing out rows marks the run as failed and
                                ' stops paging, so the Finally reports EndByError.
                                _isCollecting = False
                                itemsFailed = True
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.CollectItemsErrorSource(), ex.Message)
                            Finally
                                ' A pending correlation suspends the run: progress ends, then
                                ' EndBySuspend is sent, and services and documents are kept.
                                ' Otherwise another page is fetched while _isCollecting holds.
                                ' Only when paging stops are the lists service and XML documents
                                ' released and a final state reported.
                                If _context.IsCorrelationPending Then
                                    _collecting = False

                                    CType(Args, ICollectProgress).OnEndCollect()
                                    CType(Args, ICollectListener).OnEndCollect(ListItemCollectState.EndBySuspend)
                                Else
                                    If _isCollecting Then
                                        ' The batch counter and _resultDocument are reset before
                                        ' FetchBatch, because MergeNodes loads a fresh page only
                                        ' into a document without the list-items element.
                                        _batchIndex = 0
                                        _resultDocument.RemoveAll()
                                        _startedAt = DateTime.Now
                                        FetchBatch(Args)
                                    Else
                                        ' Once paging stops, the lists service is disposed and the
                                        ' XML state dropped, so the next run starts without them.
                                        If (_listsService IsNot Nothing) Then
                                            _listsService.Dispose()
                                            _listsService = Nothing
                                        End If
                                        _queryDocument = Nothing
                                        _resultDocument = Nothing
                                        _schemaDocument = Nothing
                                        _rootElement = Nothing
                                        _dataElement = Nothing
                                        _batchElement = Nothing
                                        Dim endTime = DateTime.Now
                                        Dim span = endTime.Subtract(_startedAt)
                                        _collecting = False
                                        ' The end state is chosen as EndByError first, then
                                        ' EndByCancel, then EndByComplete. The listener hears it
                                        ' before the progress sink is closed.
                                        If itemsFailed Then
                                            CType(Args, ICollectListener).OnEndCollect(ListItemCollectState.EndByError)
                                        ElseIf _context.IsCollectionBusy Then
                                            CType(Args, ICollectListener).OnEndCollect(ListItemCollectState.EndByCancel)
                                        Else
                                            CType(Args, ICollectListener).OnEndCollect(ListItemCollectState.EndByComplete)
                                        End If
                                        CType(Args, ICollectProgress).OnEndCollect()
                                    End If
                                End If
                            End Try
                        End If
                    End If
                Catch ex As Exception
                    ' Anything escaping the steps above ends the run with EndByError. If reporting
                    ' that also throws, both failures are logged and nothing is rethrown.
                    Try
                        _collecting = False
                        CType(Args, ICollectListener).OnEndCollect(ListItemCollectState.EndByError)
                    Catch ex2 As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.CollectWarningSource(), ResourceStrings.LogMessages.CollectItemsMethodName(), ResourceStrings.LogMessages.EndCollectFailedMessage(), ex2.Message)
                    End Try
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ListItemsCategory(), ResourceStrings.LogMessages.CollectWarningSource(), ResourceStrings.LogMessages.CollectItemsMethodName(), ex.Message)
                End Try
            End Function

            ''' <summary>
            ''' Adds one list-items response to _resultDocument under _syncRoot. The first response,
            ''' or one arriving when the document lacks a list-items element, becomes the document.
            ''' Later responses only enrich stored rows: each incoming row is matched, ignoring
            ''' case, by file reference to the first stored row with the same value. Attributes that
            ''' row lacks are copied in, and existing values stay. Incoming rows without a match are
            ''' discarded. The result is an empty string on success, a fixed message for a null
            ''' list, or the exception text.
            ''' </summary>
            Private Function MergeNodes(ByVal List As XmlNode, ByVal Args As IListItemPaging) As String
                Dim sMgs As String = String.Empty
                Dim myListWithMetadataXml As XmlElement = Nothing
                Try
                    If List Is Nothing Then
                        Return ResourceStrings.LogMessages.NullListMessage()
                    End If
                    SyncLock _syncRoot
                        If _resultDocument.HasChildNodes Then
                            myListWithMetadataXml = _resultDocument.DocumentElement(ResourceStrings.LogMessages.ListItemsElementName())
                        End If
                        If myListWithMetadataXml Is Nothing Then
                            ' Exit Try also leaves the SyncLock block, which releases the lock.
                            _resultDocument.LoadXml(ResourceStrings.LogMessages.XmlHeader() + List.OuterXml)
                            Exit Try
                        End If
                        ' The fragment is parsed into its own document, and new attributes are
                        ' created from _resultDocument, because a node can only be appended within
                        ' the document that owns it.
                        Dim doc2 As XmlDocument = New XmlDocument
                        doc2.LoadXml(ResourceStrings.LogMessages.XmlHeader() + List.OuterXml)
                        Dim List2 As XmlElement = doc2.DocumentElement(ResourceStrings.LogMessages.ListItemsElementName())
                        For Each list2Child As XmlElement In List2.ChildNodes
                            For Each listChild As XmlElement In myListWithMetadataXml.ChildNodes
                                ' Both rows must carry the file-reference attribute. A row missing
                                ' it throws, which ends the merge and returns the message, with
                                ' earlier copies already applied.
                                If (String.Equals(listChild.Attributes(ResourceStrings.LogMessages.FileRefAttribute()).Value,
                                                  list2Child.Attributes(ResourceStrings.LogMessages.FileRefAttribute()).Value,
                                                  StringComparison.InvariantCultureIgnoreCase)) Then
                                    For Each attr As XmlAttribute In list2Child.Attributes
                                        If (Not listChild.HasAttribute(attr.Name)) Then
                                            Dim xa As XmlAttribute
                                            xa = _resultDocument.CreateAttribute(attr.Name)
                                            xa.Value = attr.Value
                                            listChild.Attributes.Append(xa)
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                        Next
                        doc2 = Nothing
                    End SyncLock

                Catch ex As Exception
                    sMgs = ex.Message
                End Try

                Return sMgs
            End Function


            ''' <summary>
            ''' With disposing True, web services, tables, the data set and the completion event are
            ''' released and the XML references dropped. A failure part-way is logged and the
            ''' remaining steps are skipped. _isDisposed is set even then, so a second call does
            ''' nothing.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me._isDisposed Then
                    If disposing Then
                        Try
                            If (_listsService IsNot Nothing) Then
                                _listsService.Dispose()
                                _listsService = Nothing
                            End If
                            If (_viewsService IsNot Nothing) Then
                                _viewsService.Dispose()
                                _viewsService = Nothing
                            End If
                            If (_siteDataService IsNot Nothing) Then
                                _siteDataService.Dispose()
                                _siteDataService = Nothing
                            End If
                            _queryDocument = Nothing
                            _resultDocument = Nothing
                            _schemaDocument = Nothing
                            _rootElement = Nothing
                            _dataElement = Nothing
                            _batchElement = Nothing
                            _queryElement = Nothing
                            _batchElement2 = Nothing
                            _currentRow = Nothing
                            metadataSchemaRow = Nothing

                            If (_resultTable IsNot Nothing) Then
                                _resultTable.Dispose()
                                _resultTable = Nothing
                            End If
                            If (metadataSchemaTable IsNot Nothing) Then
                                metadataSchemaTable.Dispose()
                                metadataSchemaTable = Nothing
                            End If
                            If (_dataSet IsNot Nothing) Then
                                _dataSet.Dispose()
                                _dataSet = Nothing
                            End If
                            _completedEvent.Close()
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.CollectorCategory(), ResourceStrings.LogMessages.DisposeErrorSource(), ex.Message)
                        End Try
                    End If
                End If
                Me._isDisposed = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

        End Class

        ''' <summary>
        ''' Remembers which list request (target URL, list guid, filter) a connection is serving,
        ''' together with field lists and the field-type table, so a new request can be compared
        ''' with it.
        ''' </summary>
        Private Class ClientContext2
            Private _context As SharePointConnection
            Private _collector As ListItemCollector
            Private _filterElement As XmlElement
            Friend _targetUrl As String = String.Empty
            Friend _targetListGuid As Guid = Guid.Empty
            Friend _fieldNames As List(Of String) = New List(Of String)
            Friend _excludedFields As List(Of String) = New List(Of String)
            Friend _metadataSchemaHashTable As Hashtable

            Friend Sub New(ByVal connection As SharePointConnection)
                _context = connection
            End Sub

            ''' <summary>
            ''' Returns True only when a target URL is set, a collector is attached, the listener's
            ''' URL equals it with case-sensitive comparison, the list guid matches, and the filter
            ''' XML equals the stored filter ignoring case. A null filter or stored filter throws
            ''' inside the Try and is logged as no match. The Boolean comes back boxed as Object.
            ''' </summary>
            Friend Function IsMatch(ByVal listener As ICollectListener, ByVal filter As XmlElement) As Object
                If Not String.IsNullOrWhiteSpace(_targetUrl) AndAlso _collector IsNot Nothing Then
                    Try
                        If listener.Url.Equals(_targetUrl) Then
                            If listener.ListGuid.Equals(_targetListGuid) AndAlso String.Equals(filter.OuterXml, _filterElement.OuterXml, StringComparison.InvariantCultureIgnoreCase) Then
                                Return True
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ContextCategory(), ResourceStrings.LogMessages.MatchErrorSource(), ex.Message)
                    End Try
                End If
                Return False
            End Function
        End Class

        Partial Private Class MembershipLoader

            Private _request As IResultCollector
            Private _context As SharePointConnection
            Private _isSynchronous As Boolean
            Private _queryService As Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryService = Nothing
            Private _standardService As Pelvera.SharePoint.Remoting.StandardSearchManagement.QueryService = Nothing
            Private _resultSet As DataSet = Nothing
            Private _resultTable As DataTable = Nothing

            Private _queryText As String
            Private _namespaceManager As XmlNamespaceManager = Nothing
            Private _resultNodes As XmlNodeList = Nothing
            Private _currentNode As XmlNode = Nothing
            Private _itemNodes As XmlNodeList = Nothing
            Private _currentNode2 As XmlNode = Nothing

            Private _responseDocument As XmlDocument = Nothing

            Private _pagingToken As String = String.Empty
            Private _hitCount As Long = 1L
            ''' <summary>
            ''' _pageSize and _backoffTicks mirror the query's PagingCount and PagingStart.
            ''' StartSearch overwrites these defaults from the query, and ResumeSearch writes them
            ''' back before rebuilding it.
            ''' </summary>
            Private _pageSize As Long = 100L
            Private _backoffTicks As Long = 1L
            ''' <summary>
            ''' RunSearch waits on this event. It starts unsignalled and, being auto-reset, releases
            ''' one waiter per Set.
            ''' </summary>
            Private _completedEvent As AutoResetEvent
            Private _retryCount As Integer = 0
            Private _document As XmlDocument
            Private _recordNodes As XmlNodeList
            Private _fieldValues As Dictionary(Of String, String)
            Private _queryAttempts As Integer = 0

            ''' <summary>
            ''' Creates the completion event unsignalled, so RunSearch blocks until some search path
            ''' sets it.
            ''' </summary>
            Public Sub New(ByVal connection As SharePointConnection, ByVal request As IResultCollector, Optional ByVal isSynchronous As Boolean = False)
                _context = connection
                _request = request
                _isSynchronous = isSynchronous
                _fieldValues = New Dictionary(Of String, String)
                _completedEvent = New AutoResetEvent(False)
            End Sub

            ''' <summary>
            ''' Starts the search and blocks the calling thread until _completedEvent is set. The
            ''' catch blocks in StartSearch and the query starters set it, so a search that cannot
            ''' start does not leave the caller waiting.
            ''' </summary>
            Public Sub RunSearch()

                StartSearch(_request)
                _completedEvent.WaitOne()
            End Sub

            ''' <summary>
            ''' Cancels the pending asynchronous query on the service chosen by the request type;
            ''' enterprise and FAST share the enterprise service. Errors, such as cancelling before
            ''' that service exists, are logged rather than thrown.
            ''' </summary>
            Public Sub CancelSearch()

                Try
                    If _request.SearchServiceType = SearchServiceType.EnterpriseSearch OrElse _request.SearchServiceType = SearchServiceType.FASTSearch Then
                        _queryService.CancelAsync(Nothing)
                    ElseIf _request.SearchServiceType = SearchServiceType.StandardSearch Then
                        _standardService.CancelAsync(Nothing)
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.SearchCategory(), ResourceStrings.LogMessages.CancelSearchErrorSource(), ex.Message)
                End Try

            End Sub

            Public Sub OnSearchDone()

            End Sub

            ''' <summary>
            ''' Copies the paging window from the query and builds its XML. It then creates the
            ''' matching SOAP service with the connection's credentials and authentication, attaches
            ''' the completion handler and sends the query asynchronously. Enterprise and FAST
            ''' requests use the enterprise service; every other type uses the standard one. The
            ''' handler is attached before the query is sent, so a fast completion is not missed.
            ''' </summary>
            Private Sub StartSearch(ByVal request As IResultCollector)
                Try
                    _pageSize = request.SearchQuery.PagingCount
                    _backoffTicks = request.SearchQuery.PagingStart
                    request.SearchQuery.BuildSearchQuery()
                    If request.SearchServiceType = SearchServiceType.EnterpriseSearch OrElse request.SearchServiceType = SearchServiceType.FASTSearch Then
                        _queryService = New Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryService
                        _queryService.Url = request.Url & ResourceStrings.LogMessages.EnterpriseSearchServicePath()
                        _queryService.Credentials = _context.Credentials
                        _context.ApplySoapAuthentication(_queryService, request.Url)
                        AddHandler _queryService.QueryCompleted, AddressOf OnEnterpriseQueryCompleted
                        StartEnterpriseQuery(request.SearchQuery.SearchXml.ToString())
                    Else
                        _standardService = New Pelvera.SharePoint.Remoting.StandardSearchManagement.QueryService
                        _standardService.Url = request.Url & ResourceStrings.LogMessages.StandardSearchServicePath()
                        _standardService.Credentials = _context.Credentials
                        _context.ApplySoapAuthentication(_standardService, request.Url)
                        AddHandler _standardService.QueryCompleted, AddressOf OnStandardQueryCompleted
                        StartStandardQuery(request.SearchQuery.SearchXml.ToString())
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.SearchCategory(), ResourceStrings.LogMessages.StartSearchErrorSource(), ex.Message)
                    _completedEvent.Set()
                End Try
            End Sub

            ''' <summary>
            ''' A failure while sending is logged and signals the event, releasing RunSearch.
            ''' </summary>
            Private Sub StartEnterpriseQuery(ByVal xmlQuery As String)
                Try
                    _queryService.QueryAsync(xmlQuery)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.SearchCategory(), ResourceStrings.LogMessages.EnterpriseQueryErrorSource(), ex.Message)
                    _completedEvent.Set()
                End Try
            End Sub

            ''' <summary>
            ''' Mirrors StartEnterpriseQuery for the standard service: failures are logged and
            ''' release RunSearch.
            ''' </summary>
            Private Sub StartStandardQuery(ByVal xmlQuery As String)
                Try
                    _standardService.QueryAsync(xmlQuery)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.SearchCategory(), ResourceStrings.LogMessages.StandardQueryErrorSource(), ex.Message)
                    _completedEvent.Set()
                End Try
            End Sub

            ''' <summary>
            ''' Requests the next page: the stored paging window is written back into the query and
            ''' the XML rebuilt. A busy collection context cancels instead of querying; otherwise
            ''' the query goes to the enterprise service, and any failure is logged and releases
            ''' RunSearch.
            ''' </summary>
            Private Sub ResumeSearch()
                Try
                    _request.SearchQuery.PagingStart = _backoffTicks
                    _request.SearchQuery.PagingCount = _pageSize
                    _request.SearchQuery.BuildSearchQuery()
                    If _context.IsCollectionBusy Then
                        CancelSearch()
                    Else
                        StartEnterpriseQuery(_request.SearchQuery.SearchXml.ToString())
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.SearchCategory(), ResourceStrings.LogMessages.EnterpriseQueryErrorSource(), ex.Message)
                    _completedEvent.Set()
                End Try

            End Sub

        End Class

#End Region

    End Class
End Namespace
