' Handles the completion of each asynchronous list-items request for a ListItemCollector and folds
' the returned batches into a shared result document. OnGetListItemsCompleted is the callback. On
' success it advances _batchIndex and calls MergeResult, then calls either RequestNextBatch for
' the next batch or CollectListItems after the last one. On cancellation or error it logs, may
' retry, and otherwise ends the run. Paths that end a run clear _collecting, normally report a
' ListItemCollectState through _request.OnEndCollect, and set _completedEvent so a waiting thread
' resumes. MergeResult works on _resultDocument under _syncRoot and reports failure by returning a
' message instead of throwing.
Imports System.Threading
Imports System.Xml

Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.QueryManagement

Namespace App.SharePointSync
    Partial Public Class ListCollector
        Partial Private Class ListItemCollector
            Implements IDisposable

            ''' <summary>
            ''' Set by the cancellation and error paths below. As an AutoResetEvent, it releases one
            ''' waiting thread per Set and then resets itself.
            ''' </summary>
            Private _completedEvent As AutoResetEvent

            ''' <summary>
            ''' Callback for a finished GetListItems request. Only one of three branches does work:
            ''' cancellation, error or result. The first two leave through Exit Sub.
            ''' </summary>
            Private Sub OnGetListItemsCompleted(ByVal sender As Object, ByVal e As GetListItemsCompletedEventArgs)
                ' A cancelled request ends the run with EndByCancel and is never retried. Both
                ' collection flags are cleared before OnEndCollect and the event, so the state is
                ' settled before anything reacts to the end.
                If e.Cancelled Then
                    _isCollecting2 = False
                    _collecting = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.igr())
                    _request.OnEndCollect(ListItemCollectState.EndByCancel)
                    _completedEvent.[Set]()
                    Exit Sub
                End If
                ' The error is logged with the request's Url and RelativeUrl before it is
                ' classified. The classification runs inside a Try, so if handling one error
                ' throws, the run still ends in the Catch further down.
                If e.Error IsNot Nothing Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.iip(), e.[Error].Message, _request.Url, _
                     _request.RelativeUrl)
                    If Not e.[Error].InnerException Is Nothing Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.iiq(), e.[Error].InnerException.Message)
                    End If
                    Try
                        If TypeOf e.[Error] Is Net.WebException Then ' excepion happened at the webservice level
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.iip(), ResourceStrings.LogMessages.esd())
                            Dim exError As Net.WebException = DirectCast(e.[Error], Net.WebException)
                            ' A cancelled web request is reported as an error end, not a cancel
                            ' end, and is not retried.
                            If exError.Status = Net.WebExceptionStatus.RequestCanceled Then
                                _isCollecting2 = False
                                _collecting = False
                                _request.OnEndCollect(ListItemCollectState.EndByError)
                                _completedEvent.[Set]()
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.iir())
                                Exit Sub
                            ElseIf Not _isCollecting2 Then
                                ' _isCollecting2 acts as a one-retry flag. The first WebException
                                ' waits 10 seconds on this callback thread, sets the flag and
                                ' reissues the batch. A second WebException before any successful
                                ' result reaches the Else branch and ends the run. A successful
                                ' result clears the flag again, so a later failure can retry once
                                ' more.
                                Thread.Sleep(10000)
                                _isCollecting2 = True
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.iis(), exError.Message, _request.Url, _
                                _request.RelativeUrl)
                                RequestNextBatch()
                            Else
                                ' The retry has already been used, so the run ends with
                                ' EndByError.
                                _collecting = False
                                _request.OnEndCollect(ListItemCollectState.EndByError)
                                _completedEvent.[Set]()
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.esd(), exError.Message, _request.Url, _
                                                                           _request.RelativeUrl)
                            End If
                            Exit Sub
                        ElseIf TypeOf e.[Error] Is Web.Services.Protocols.SoapException Then

                            ' The SOAP fault detail is reparsed on its own so that one child
                            ' element, named by iiu, can be read. Its text decides whether the
                            ' request is retried with a different query.
                            Dim oDoc As New XmlDocument()
                            Dim eleThresholdErr As XmlElement = Nothing

                            Dim err As Web.Services.Protocols.SoapException = DirectCast(e.[Error], Web.Services.Protocols.SoapException)
                            If Not err.Detail Is Nothing Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.iit(), err.Detail.OuterXml)
                                ' The detail XML is prefixed with the hfw string before loading,
                                ' which is the same prefix MergeResult puts on result batches.
                                oDoc.LoadXml(ResourceStrings.LogMessages.hfw() & err.Detail.OuterXml)

                                If (Not oDoc.DocumentElement Is Nothing AndAlso Not oDoc.DocumentElement(ResourceStrings.LogMessages.iiu()) Is Nothing) Then
                                    eleThresholdErr = oDoc.DocumentElement(ResourceStrings.LogMessages.iiu())
                                    ' Only two detail values, compared ignoring case, lead to the
                                    ' retry logic. Any other value ends the run and logs the
                                    ' detail text and the fault's stack trace.
                                    If String.Equals(eleThresholdErr.InnerText, ResourceStrings.LogMessages.hqp(), StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(eleThresholdErr.InnerText, ResourceStrings.LogMessages.iiv(), StringComparison.InvariantCultureIgnoreCase) Then
                                        Try
                                            ' Recovery needs both RetryOnFailure on the context
                                            ' and a SafeQueryXml on the view query. If either is
                                            ' missing, the run ends with EndByError and a distinct
                                            ' log message.
                                            If _context.RetryOnFailure Then

                                                If (_request.ViewQuery.SafeQueryXml IsNot Nothing) Then
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.iiw(), ResourceStrings.LogMessages.iix(), eleThresholdErr.InnerText)
                                                    ' Listeners are notified before the query is
                                                    ' swapped, so they hear of the switch before the new
                                                    ' request goes out.
                                                    _request.OnNotify(NotificationEventType.ThresholdSafeQueryExecution)

                                                    ' _includeAll is set and _queryElement is rewritten
                                                    ' in place before RequestNextBatch, so the reissued
                                                    ' request is built from the safe query. _batchIndex
                                                    ' is left as it is on this path.
                                                    _includeAll = True
                                                    _queryElement.InnerXml = _request.ViewQuery.SafeQueryXml
                                                    RequestNextBatch()

                                                Else
                                                    _isCollecting2 = False
                                                    _collecting = False
                                                    _request.OnEndCollect(ListItemCollectState.EndByError)
                                                    _completedEvent.[Set]()
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.iiy())
                                                End If
                                            Else
                                                _isCollecting2 = False
                                                _collecting = False
                                                _request.OnEndCollect(ListItemCollectState.EndByError)
                                                _completedEvent.[Set]()
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.iiz())
                                            End If
                                            Exit Sub
                                        Catch ex As Exception
                                            _isCollecting2 = False
                                            _collecting = False
                                            _request.OnEndCollect(ListItemCollectState.EndByError)
                                            _completedEvent.[Set]()
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ija(), ex.Message)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijb(), err.Detail.InnerText, _
                                            _request.Url, _request.RelativeUrl)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijc(), err.StackTrace)
                                        End Try
                                    Else
                                        _isCollecting2 = False
                                        _collecting = False
                                        _request.OnEndCollect(ListItemCollectState.EndByError)
                                        _completedEvent.[Set]()
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijb(), err.Detail.InnerText, _
                                              _request.Url, _request.RelativeUrl)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijc(), err.StackTrace)
                                    End If
                                    Exit Sub
                                Else
                                    ' The detail is present but has no element named by iiu. The
                                    ' run ends, and a fixed message is logged in place of the
                                    ' detail text.
                                    _isCollecting2 = False
                                    _collecting = False
                                    _request.OnEndCollect(ListItemCollectState.EndByError)
                                    _completedEvent.[Set]()
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ecc(), ResourceStrings.LogMessages.ijb(), ResourceStrings.LogMessages.ijd(), _
                                    _request.Url, _request.RelativeUrl)
                                    Exit Sub
                                End If
                            Else
                                ' A SoapException with no Detail ends the run, since there is
                                ' nothing to classify.
                                _isCollecting2 = False
                                _collecting = False
                                _request.OnEndCollect(ListItemCollectState.EndByError)
                                _completedEvent.[Set]()
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ecc(), ResourceStrings.LogMessages.ijb(), ResourceStrings.LogMessages.ije(), _
                                _request.Url, _request.RelativeUrl)
                                Exit Sub
                            End If
                        Else
                            ' Any other exception type ends the run at once with no retry. The
                            ' inner exception is then logged, and its Detail is read when the
                            ' inner exception is itself a SoapException.
                            _isCollecting2 = False
                            _collecting = False
                            _request.OnEndCollect(ListItemCollectState.EndByError)
                            _completedEvent.[Set]()
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijf(), e.[Error].Message, _request.Url, _
                                                               _request.RelativeUrl)
                            If Not e.[Error].InnerException Is Nothing Then
                                If TypeOf e.[Error].InnerException Is Web.Services.Protocols.SoapException Then
                                    Dim err As Web.Services.Protocols.SoapException = DirectCast(e.[Error].InnerException, Web.Services.Protocols.SoapException)
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijg(), err.Detail.InnerText)
                                Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijh(), e.[Error].InnerException.Message)
                                End If
                            Else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.iji())
                            End If
                        End If

                    Catch exp As Exception

                        ' Reached when classifying or logging the error throws, for example when a
                        ' fault's InnerText is read from a Detail that is Nothing.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), exp.Message)

                        ' The inner exception is logged inside its own Try, so a failure there
                        ' cannot stop the end-of-run steps that follow.
                        Try
                            If e.[Error].InnerException IsNot Nothing Then
                                If TypeOf e.[Error].InnerException Is Web.Services.Protocols.SoapException Then
                                    Dim err As Web.Services.Protocols.SoapException = DirectCast(e.[Error].InnerException, Web.Services.Protocols.SoapException)
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijj(), _
                                    err.Detail.InnerText)
                                Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijk(), e.[Error].InnerException.Message)
                                End If
                            Else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijl())
                            End If
                        Catch x As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijm(), x.Message)
                        End Try


                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.eei(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijn())

                        _isCollecting2 = False
                        ' OnEndCollect is skipped when _collecting is already False, so a branch
                        ' that reported its end before throwing does not report a second time. The
                        ' event is set either way.
                        If _collecting Then
                            _collecting = False
                            _request.OnEndCollect(ListItemCollectState.EndByError)
                        End If
                        _completedEvent.[Set]()
                    End Try
                    Exit Sub
                End If

                Try
                    ' A Nothing Result that comes with no error changes no state here.
                    If e.Result IsNot Nothing Then

                        _isCollecting2 = False

                        ' _batchIndex counts completed batches. With _batchCount = 3, the first
                        ' two completions raise it to 1 and 2, and each is followed by
                        ' RequestNextBatch. The third raises it to 3, which merges and hands off
                        ' to CollectListItems. A value above _batchCount does nothing.
                        _batchIndex = _batchIndex + 1
                        If _batchIndex < _batchCount Then

                            ' This batch is merged before the next request is issued, so a later
                            ' completion never merges while this one does. A failed merge ends
                            ' the run through the Catch below.
                            Dim mergeErr As String = MergeResult(e.Result)
                            ' Turning the returned message into an exception sends merge failures
                            ' into the Catch below, which ends the run.
                            If mergeErr.Length > 0 Then Throw New InvalidOperationException(mergeErr)
                            RequestNextBatch()

                        ElseIf _batchIndex = _batchCount Then

                            Dim mergeErr As String = MergeResult(e.Result)
                            If mergeErr.Length > 0 Then Throw New InvalidOperationException(mergeErr)
                            ' The last batch is merged before CollectListItems runs, so
                            ' _resultDocument already holds every batch when it is called.
                            CollectListItems()
                        End If
                    End If
                Catch ex As Exception
                    ' OnEndCollect and the Set are guarded, so a failure in either is logged
                    ' without hiding the original exception. That exception is logged next,
                    ' together with _batchIndex and _batchCount.
                    Try
                        _collecting = False
                        _request.OnEndCollect(ListItemCollectState.EndByError)
                        _completedEvent.[Set]()
                    Catch x As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.dyp(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ihq(), ResourceStrings.LogMessages.ihr(), x.Message)
                    End Try
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.dyp(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ihq(), ex.Message)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.dyp(), ResourceStrings.LogMessages.ihl(), ResourceStrings.LogMessages.ijo(), _batchIndex, _batchCount)
                End Try
            End Sub

            ''' <summary>
            ''' Returns String.Empty on success and an error message otherwise, and does not throw.
            ''' The caller turns a non-empty message into an exception.
            ''' </summary>
            Private Function MergeResult(ByVal result As XmlNode) As String
                Dim errMsg As String = String.Empty

                Dim xdra As XmlElement = Nothing
                Try
                    ' A Nothing result returns the ihc message instead of merging.
                    If result Is Nothing Then
                        Return ResourceStrings.LogMessages.ihc()
                    Else


                        ' _syncRoot guards _resultDocument across completion callbacks while it is
                        ' read and rewritten.
                        SyncLock _syncRoot
                            ' xdra is the element named by hfx in the accumulated document. An
                            ' empty document, or one without that element, means no batch has been
                            ' stored yet.
                            If (_resultDocument.HasChildNodes) Then
                                xdra = _resultDocument.DocumentElement(ResourceStrings.LogMessages.hfx())
                            End If


                            If xdra Is Nothing Then

                                ' For the first batch, the document is replaced wholesale by the
                                ' prefixed result, which becomes the base that later batches merge
                                ' into.
                                _resultDocument.LoadXml(ResourceStrings.LogMessages.hfw() & result.OuterXml)
                            Else


                                ' Later batches are parsed into a separate document and merged row
                                ' by row. Each child of the new hfx element is matched to an
                                ' existing child whose gxm attribute is equal ignoring case, and
                                ' only the attributes the existing row lacks are copied. For
                                ' example, an existing row gxm=7, A=1 and a new row gxm=7, A=2,
                                ' B=3 give gxm=7, A=1, B=3. New rows with no match are not added,
                                ' and a row missing gxm throws, which is caught and returned as
                                ' the message.
                                Dim nDoc As New XmlDocument()
                                nDoc.LoadXml(ResourceStrings.LogMessages.hfw() & result.OuterXml)
                                Dim nXdr As XmlElement = nDoc.DocumentElement(ResourceStrings.LogMessages.hfx())
                                For Each chld As XmlElement In nXdr.ChildNodes
                                    For Each achld As XmlElement In xdra.ChildNodes
                                        If String.Equals(achld.Attributes(ResourceStrings.LogMessages.gxm()).Value, chld.Attributes(ResourceStrings.LogMessages.gxm()).Value, StringComparison.InvariantCultureIgnoreCase) Then
                                            For Each attr As XmlAttribute In chld.Attributes
                                                If Not achld.HasAttribute(attr.Name) Then
                                                    ' The attribute is created from _resultDocument
                                                    ' because a node owned by nDoc cannot be appended to
                                                    ' an element of another document.
                                                    Dim attrNA As XmlAttribute = _resultDocument.CreateAttribute(attr.Name)
                                                    attrNA.Value = attr.Value
                                                    achld.Attributes.Append(attrNA)
                                                End If
                                            Next
                                            ' Only the first matching existing row receives the
                                            ' attributes.
                                            Exit For
                                        End If
                                    Next
                                Next
                                nDoc = Nothing
                            End If
                        End SyncLock
                    End If
                Catch ex As Exception
                    ' Any load or merge exception becomes the returned message. Attributes copied
                    ' before the failure stay in _resultDocument.
                    errMsg = ex.Message
                End Try
                Return errMsg
            End Function

        End Class
    End Class
End Namespace
