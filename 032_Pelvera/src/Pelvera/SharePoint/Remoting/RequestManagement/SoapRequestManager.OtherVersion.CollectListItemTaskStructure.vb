' Gathers list items through one or more asynchronous SOAP list-item calls and folds each result
' into a single XmlDocument. CollectListItemCompleted is the completion handler for each call. On
' success it counts the batch and merges it through MergeSoapResultData, then calls
' CollectAllListItems for the next batch or CloseCollectAllItems after the last one. On failure it
' makes one delayed retry, switches to the consumer's threshold-safe query, or ends the collection
' by reporting a ListItemCollectState through OnEndCollect and setting mAutoResetEvent.
' MergeSoapResultData runs under syncObject and matches rows by ows_FileRef, adding only the
' attributes a stored row lacks.
Imports Pelvera.SharePoint.Remoting.WebServices
Imports System.ServiceModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Threading
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.SiteManagement
Imports Pelvera.Windows.Application.Logging
Imports System.Xml
Imports System.Text

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class SoapRequestManager

        Partial Private Class CollectListItemTaskStructure
            Implements IDisposable
#Region "Variables"
            ''' <summary>
            ''' The request being served: it supplies Url, RelativeUrl and ViewQuery for logging and
            ''' fallback, and receives the OnNotify and OnEndCollect callbacks.
            ''' </summary>
            Private mCollectListItemRequest As IListItemCollectRequest
            ''' <summary>
            ''' Only AllowThresholdSafeExecution is read here; when it is False, a threshold error
            ''' code ends the collection instead of retrying with the safe query.
            ''' </summary>
            Private mHttpRequestManager As HttpRequestManager
            ''' <summary>
            ''' Accumulated result, empty until the first successful merge loads the whole first
            ''' response into it; later batches only add attributes to its existing rows.
            ''' </summary>
            Private mAllListItems As XmlDocument
            ''' <summary>
            ''' Its inner XML is overwritten with ViewQuery.ThresholdSafeQuery when a threshold
            ''' error code triggers the fallback.
            ''' </summary>
            Private mAllListItemsData As XmlElement
            ''' <summary>
            ''' Count of successful non-Nothing results so far, compared against
            ''' mTotalNumberOfListItemsToCollect to choose between fetching the next batch and
            ''' closing.
            ''' </summary>
            Private mNumberOfListItemsCollected As Integer
            Private mTotalNumberOfListItemsToCollect As Integer
            ''' <summary>
            ''' Allows one delayed retry after a WebException that is not RequestCanceled; it is
            ''' cleared on each successful result, so every batch gets its own retry.
            ''' </summary>
            Private isReinvoked As Boolean
            ''' <summary>
            ''' Cleared on each error or cancel path in CollectListItemCompleted.
            ''' </summary>
            Private IsCollectListItemRequestExecuting As Boolean
            ''' <summary>
            ''' Set at the end of each error or cancel path, which releases one thread waiting on
            ''' the event.
            ''' </summary>
            Private mAutoResetEvent As AutoResetEvent
            ''' <summary>
            ''' Set to True when the threshold-safe query replaces the original; nothing here resets
            ''' it.
            ''' </summary>
            Private mThresholdSafeQueryExecution As Boolean
            ''' <summary>
            ''' Lock object that MergeSoapResultData holds while it reads and changes mAllListItems.
            ''' </summary>
            Private syncObject As Object
#End Region

            ''' <summary>
            ''' Cancellation is checked before Error. Each error or cancel path keeps the same
            ''' order: clear the executing flag, report the end state through OnEndCollect, then set
            ''' mAutoResetEvent.
            ''' </summary>
            Private Sub CollectListItemCompleted(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Remoting.ListManagement.GetListItemsCompletedEventArgs)
                ' Only this branch reports EndByCancel; every other path that ends the collection
                ' here reports EndByError.
                If e.Cancelled Then
                    Me.isReinvoked = False
                    Me.IsCollectListItemRequestExecuting = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Operation has been cancelled by the user")
                    Me.mCollectListItemRequest.OnEndCollect(ListItemCollectState.EndByCancel)
                    Me.mAutoResetEvent.Set()
                Else
                    If Not e.Error Is Nothing Then
                        Try
                            If TypeOf e.Error Is System.Net.WebException Then
                                Dim objWebException As System.Net.WebException = DirectCast(e.Error, System.Net.WebException)
                                ' A WebException with status RequestCanceled is logged as a
                                ' cancellation but still reports EndByError, and it is not
                                ' retried.
                                If objWebException.Status = System.Net.WebExceptionStatus.RequestCanceled Then
                                    Me.isReinvoked = False
                                    Me.IsCollectListItemRequestExecuting = False
                                    Me.mCollectListItemRequest.OnEndCollect(ListItemCollectState.EndByError)
                                    Me.mAutoResetEvent.Set()
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Operation has been cancelled by the user/application")
                                Else
                                    ' On the first failure, the thread running this callback
                                    ' sleeps 10000 ms (10 seconds), marks the retry as used and
                                    ' reissues the call via CollectAllListItems. A second
                                    ' WebException before any success finds isReinvoked True and
                                    ' ends the collection with EndByError.
                                    If Not Me.isReinvoked Then
                                        System.Threading.Thread.Sleep(10000)
                                        Me.isReinvoked = True
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "WebException - retrying", objWebException.Message, Me.mCollectListItemRequest.Url, Me.mCollectListItemRequest.RelativeUrl)
                                        Me.CollectAllListItems()
                                    Else
                                        Me.IsCollectListItemRequestExecuting = False
                                        Me.mCollectListItemRequest.OnEndCollect(ListItemCollectState.EndByError)
                                        Me.mAutoResetEvent.Set()
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "WebException", objWebException.Message, Me.mCollectListItemRequest.Url, Me.mCollectListItemRequest.RelativeUrl)
                                    End If
                                End If
                            ElseIf TypeOf e.Error Is SoapException Then
                                Dim errorDocument As New XmlDocument()
                                Dim errorCode As XmlElement = Nothing
                                Dim soapError As SoapException = DirectCast(e.Error, SoapException)
                                ' The SOAP fault detail is reparsed to read its errorcode child.
                                ' If Detail has no errorcode element, errorCode is Nothing, the
                                ' InnerText access throws, and the outer Catch ends the collection
                                ' with EndByError.
                                errorDocument.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & soapError.Detail.OuterXml)
                                errorCode = errorDocument.DocumentElement.Item("errorcode")
                                ' Only these two codes, compared case-insensitively, lead to the
                                ' threshold-safe fallback; any other code ends the collection.
                                If (String.Equals(errorCode.InnerText, "0x80070024", StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(errorCode.InnerText, "0x80070093", StringComparison.InvariantCultureIgnoreCase)) Then
                                    Try
                                        If Me.mHttpRequestManager.AllowThresholdSafeExecution Then
                                            ' The fallback needs both consumer opt-in through
                                            ' AllowThresholdSafeExecution and a non-Nothing
                                            ' ThresholdSafeQuery; if either is missing, the
                                            ' collection ends with EndByError and a log line
                                            ' naming the missing one.
                                            If Not Me.mCollectListItemRequest.ViewQuery.ThresholdSafeQuery Is Nothing Then
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectLIstItemCompleted", "Switched back to the normal/safe mode from optimized mode", errorCode.InnerText)
                                                Me.mCollectListItemRequest.OnNotify(NotificationEventType.ThresholdSafeQueryExecution)
                                                Me.mThresholdSafeQueryExecution = True
                                                ' mNumberOfListItemsCollected and mAllListItems keep
                                                ' their values, so batches already merged still
                                                ' count toward the total after the switch.
                                                Me.mAllListItemsData.InnerXml = Me.mCollectListItemRequest.ViewQuery.ThresholdSafeQuery
                                                Me.CollectAllListItems()
                                            Else
                                                Me.isReinvoked = False
                                                Me.IsCollectListItemRequestExecuting = False
                                                Me.mCollectListItemRequest.OnEndCollect(ListItemCollectState.EndByError)
                                                Me.mAutoResetEvent.Set()
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Threshold safe query is NOT specified by the consumer.")
                                            End If
                                        Else
                                            Me.isReinvoked = False
                                            Me.IsCollectListItemRequestExecuting = False
                                            Me.mCollectListItemRequest.OnEndCollect(ListItemCollectState.EndByError)
                                            Me.mAutoResetEvent.Set()
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Threshold safe execution is ignored by the consumer.")
                                        End If
                                    Catch ex As Exception
                                        Me.isReinvoked = False
                                        Me.IsCollectListItemRequestExecuting = False
                                        Me.mCollectListItemRequest.OnEndCollect(ListItemCollectState.EndByError)
                                        Me.mAutoResetEvent.Set()
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Notify block", ex.Message)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "SoapException", soapError.Detail.InnerText, Me.mCollectListItemRequest.Url, Me.mCollectListItemRequest.RelativeUrl)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "SoapException-Trace", soapError.StackTrace)
                                    End Try
                                Else
                                    Me.isReinvoked = False
                                    Me.IsCollectListItemRequestExecuting = False
                                    Me.mCollectListItemRequest.OnEndCollect(ListItemCollectState.EndByError)
                                    Me.mAutoResetEvent.Set()
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "SoapException", soapError.Detail.InnerText, Me.mCollectListItemRequest.Url, Me.mCollectListItemRequest.RelativeUrl)
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "SoapException-Trace", soapError.StackTrace)
                                End If
                            Else
                                ' Any other exception type is not retried. It ends the collection
                                ' and logs the message, followed by one level of inner exception.
                                Me.isReinvoked = False
                                Me.IsCollectListItemRequestExecuting = False
                                Me.mCollectListItemRequest.OnEndCollect(ListItemCollectState.EndByError)
                                Me.mAutoResetEvent.Set()
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Error", e.Error.Message, Me.mCollectListItemRequest.Url, Me.mCollectListItemRequest.RelativeUrl)
                                If Not (e.Error.InnerException Is Nothing) Then
                                    If TypeOf e.Error.InnerException Is SoapException Then
                                        Dim sex As SoapException = DirectCast(e.Error.InnerException, SoapException)
                                        ' A SoapException without Detail falls back to its
                                        ' Message.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Error-SoapInner", If(sex.Detail IsNot Nothing, sex.Detail.InnerText, sex.Message))
                                    Else
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Error-Inner", e.Error.InnerException.Message)
                                    End If
                                Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "No inner error encountered")
                                End If
                            End If
                        Catch ex As Exception
                            ' A failure while handling the error ends the collection with
                            ' EndByError and is logged here, along with any inner exception. The
                            ' nested Trys keep these steps from throwing out of the handler.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", ex.Message)
                            ' This is kept apart from the inner-exception logging below, so a
                            ' throw from OnEndCollect or Set does not stop those details from
                            ' being logged.
                            Try
                                Me.isReinvoked = False
                                Me.IsCollectListItemRequestExecuting = False
                                Me.mCollectListItemRequest.OnEndCollect(ListItemCollectState.EndByError)
                                Me.mAutoResetEvent.Set()
                            Catch exc As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Error level handling", "Leaving control to calling application", exc.Message)
                            End Try
                            Try
                                If Not e.Error.InnerException Is Nothing Then
                                    If TypeOf e.Error.InnerException Is SoapException Then
                                        Dim sex As SoapException = DirectCast(e.Error.InnerException, SoapException)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Catch-SoapInner", If(sex.Detail IsNot Nothing, sex.Detail.InnerText, sex.Message))
                                    Else
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Catch-Inner", e.Error.InnerException.Message)
                                    End If
                                Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "No inner catch encountered")
                                End If
                            Catch exc As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectListItemCompleted", "Inner exception filter", exc.Message)
                            End Try
                        End Try
                    Else
                        ' No error - so it is a success case
                        Try
                            ' A Nothing result changes no counter and calls neither
                            ' CollectAllListItems nor any end callback.
                            If Not e.Result Is Nothing Then
                                Me.isReinvoked = False  ' We call CollectAllListItems() again from CollectListItemCompleted() during WebException

                                Me.mNumberOfListItemsCollected += 1

                                ' Example with a total of 3: completions one and two merge and
                                ' request the next batch, and completion three reaches equality,
                                ' merges and calls CloseCollectAllItems. A count above the total
                                ' matches neither branch, so nothing further happens.
                                If Me.mNumberOfListItemsCollected < Me.mTotalNumberOfListItemsToCollect Then
                                    ' This result is merged before the next batch is requested.
                                    ' MergeSoapResultData takes syncObject so that merges from two
                                    ' completions cannot interleave.
                                    Dim mergeMessage As String = Me.MergeSoapResultData(e.Result)
                                    ' A non-empty message from MergeSoapResultData means the merge
                                    ' failed; throwing sends control to the Catch below, which
                                    ' ends the collection with EndByError.
                                    If Not String.IsNullOrEmpty(mergeMessage) Then
                                        Throw New InvalidOperationException(mergeMessage)
                                    End If
                                    ' Collect more list items.
                                    Me.CollectAllListItems()
                                ElseIf (Me.mNumberOfListItemsCollected = Me.mTotalNumberOfListItemsToCollect) Then
                                    ' Enough list items have been collected.
                                    ' Merge the list items totally
                                    Dim mergeMessage As String = Me.MergeSoapResultData(e.Result)
                                    If String.IsNullOrEmpty(mergeMessage) Then
                                        Me.CloseCollectAllItems()
                                    Else
                                        Throw New InvalidOperationException(mergeMessage)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' This path clears the executing flag, reports EndByError and sets the
                            ' event, and leaves isReinvoked unchanged.
                            Try
                                Me.IsCollectListItemRequestExecuting = False
                                Me.mCollectListItemRequest.OnEndCollect(ListItemCollectState.EndByError)
                                Me.mAutoResetEvent.Set()
                            Catch exc As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItemCompleted", "Result level parsing", "Leaving control to calling application", exc.Message)
                            End Try
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItemCompleted", "Result level parsing", ex.Message)
                            ' Logs the counter and the total so the batch whose merge failed can
                            ' be identified.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItemCompleted", "Merge index and count", Me.mNumberOfListItemsCollected, Me.mTotalNumberOfListItemsToCollect)
                        End Try
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Reports failure as a returned string rather than an exception: an empty string means
            ''' success, and anything else is "Result is NULL" or the caught exception's message.
            ''' </summary>
            Private Function MergeSoapResultData(ByVal r As XmlNode) As String
                Dim returnMessage As String = String.Empty
                Dim sourceRowsData As XmlElement = Nothing

                Try
                    If r Is Nothing Then
                        Return "Result is NULL"
                    End If

                    SyncLock Me.syncObject
                        ' On the first call the document has no child nodes, so sourceRowsData
                        ' stays Nothing and the whole response becomes the document.
                        If Me.mAllListItems.HasChildNodes Then
                            ' Item returns the first child element with this qualified name. If
                            ' there is none, sourceRowsData stays Nothing and the next response is
                            ' loaded over the current content instead of being merged.
                            sourceRowsData = Me.mAllListItems.DocumentElement.Item("rs:data")
                        End If

                        If sourceRowsData Is Nothing Then
                            ' LoadXml replaces any earlier content of mAllListItems.
                            Me.mAllListItems.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & r.OuterXml)
                        Else
                            ' Read the new data into an XmlDocument
                            Dim listItemsToMerge As New XmlDocument()
                            ' Parsed into a separate document. Values are copied below through new
                            ' attributes created by mAllListItems, because a node owned by one
                            ' XmlDocument cannot be appended to another.
                            listItemsToMerge.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & r.OuterXml)
                            ' Get the collected list item data into an XmlElement object
                            Dim targetRowsData As XmlElement = listItemsToMerge.DocumentElement.Item("rs:data")
                            ' Loop through all the list items in the the collected data from the server
                            For Each mergeSourceRow As XmlElement In targetRowsData.ChildNodes
                                ' For each of the list item in the collected data, find the matching row in the merged data
                                ' and copy the attributes that it does not have yet
                                Dim virtualRowInSourceData As XmlElement = Nothing
                                ' Linear search: with N stored rows and M incoming rows, this
                                ' costs up to N×M comparisons per batch. An incoming row with no
                                ' matching ows_FileRef adds nothing, so the first response fixes
                                ' the set of rows.
                                For Each virtualRowInSourceData In sourceRowsData.ChildNodes
                                    ' Example: a stored row has ows_FileRef="/Docs/a.txt" and
                                    ' ows_Title="A"; an incoming row has
                                    ' ows_FileRef="/DOCS/a.txt", ows_Title="B" and ows_Author="x".
                                    ' The case-insensitive match succeeds, ows_Author is added and
                                    ' ows_Title stays "A". A row without ows_FileRef makes
                                    ' Attributes return Nothing, so .Value throws and the Catch
                                    ' returns the message.
                                    If (String.Equals(virtualRowInSourceData.Attributes("ows_FileRef").Value, mergeSourceRow.Attributes("ows_FileRef").Value, StringComparison.InvariantCultureIgnoreCase)) Then
                                        ' Copy the attribute one by one.
                                        For Each targetRowAttribute As XmlAttribute In mergeSourceRow.Attributes
                                            If Not virtualRowInSourceData.HasAttribute(targetRowAttribute.Name) Then
                                                Dim newAttribute As XmlAttribute = Me.mAllListItems.CreateAttribute(targetRowAttribute.Name)
                                                newAttribute.Value = targetRowAttribute.Value
                                                virtualRowInSourceData.Attributes.Append(newAttribute)
                                            End If
                                        Next
                                        ' Stops at the first matching stored row, so each incoming
                                        ' row adds attributes to only one stored row.
                                        Exit For
                                    End If
                                Next
                            Next

                            listItemsToMerge = Nothing
                        End If
                    End SyncLock
                Catch ex As Exception
                    ' Any exception, including an XML parse error, becomes the returned message;
                    ' attributes already added to mAllListItems before the failure remain in
                    ' place.
                    returnMessage = ex.Message
                End Try
                Return returnMessage
            End Function
        End Class
    End Class
End Namespace
