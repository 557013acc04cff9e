' Runs one page of a SharePoint search for the membership loader and turns the XML reply into
' collected items. RunQuery sets the start index from _backoffTicks and the row limit from
' _pageSize, then starts a standard query unless the collection context is busy. The two
' completion handlers log cancellation, errors or empty replies and pass a result string on.
' ProcessResponse sorts the reply by marker strings. It can retry after a pause, shrink the page
' size, back off and restart the whole search, take a user language from the reply, or parse each
' result row into a FileInfo handed to _request.OnCollect. Most ending paths signal
' _completedEvent, while the retry and restart paths leave it unsignalled so a waiter keeps
' waiting for the next reply.
Imports System.Xml
Imports System.Threading
Imports SearchQueries

Namespace App.SharePointSync
    Partial Public Class ListCollector
        Partial Private Class MembershipLoader
#Region "Variables"
#End Region
            ''' <summary>
            ''' Copies the paging state into the search query before it is built. StartIndex comes
            ''' from _backoffTicks, which ProcessResponse raises by 100 on each back-off restart.
            ''' RowLimit comes from _pageSize, which ProcessResponse lowers to 10 and then 5 as
            ''' retries build up. If the context reports busy once the query is built, the search is
            ''' cancelled instead of started. An exception is only logged, and _completedEvent is
            ''' not set here.
            ''' </summary>
            Private Sub RunQuery()
                Try
                    _request.SearchQuery.StartIndex = _backoffTicks
                    _request.SearchQuery.RowLimit = _pageSize
                    _request.SearchQuery.BuildSearchQuery()
                    If _context.IsCollectionBusy Then
                        CancelSearch()
                    Else
                        StartStandardQuery(_request.SearchQuery.QueryText.ToString())
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationName(), ResourceStrings.LogMessages.LogModuleName(), ex.Message) 'Logs error message
                End Try
            End Sub

#Region "Asynchronous Query Completed"
            ''' <summary>
            ''' Completion handler for the enterprise search service. The checks run in the order
            ''' cancelled, error, result, so a cancelled call is never inspected for an error. Each
            ''' failure path logs and sets _completedEvent so a waiting thread is released. A
            ''' non-null result goes to ProcessResponse, which decides for itself whether to signal.
            ''' </summary>
            Private Sub OnEnterpriseQueryCompleted(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryCompletedEventArgs)
                Try
                    If e.Cancelled Then
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationName(), ResourceStrings.LogMessages.EnterpriseSearchQueryCompleted(), ResourceStrings.LogMessages.Cancelled()) 'Logs error message
                        _completedEvent.Set()
                        Exit Sub
                    End If
                    If Not e.Error Is Nothing Then
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationName(), ResourceStrings.LogMessages.EnterpriseSearchQueryCompleted(), ResourceStrings.LogMessages.ErrorPrefix(), e.Error.Message) 'Logs error message
                        ' The inner message is written as a second log entry, so both layers of a
                        ' wrapped failure are recorded.
                        If Not e.Error.InnerException Is Nothing Then
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationName(), ResourceStrings.LogMessages.EnterpriseSearchQueryCompleted(), e.Error.InnerException.Message) 'Logs error message
                        End If
                        _completedEvent.Set()
                        Exit Sub
                    End If
                    If Not e.Result Is Nothing Then
                        ProcessResponse(e.Result)
                    Else
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationName(), ResourceStrings.LogMessages.EnterpriseSearchQueryCompleted(), ResourceStrings.LogMessages.NoResults()) ' Logs error message
                        _completedEvent.Set()
                    End If
                Catch ex As Exception
                    ' Exceptions thrown out of ProcessResponse also land here, so the event is
                    ' still set and the waiter is not left blocked.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.EnterpriseSearchQueryCompleted(), ex.Message) ' Logs error message
                    _completedEvent.Set()
                End Try
            End Sub

            ''' <summary>
            ''' Follows the same cancelled, error, result sequence as the enterprise handler, but a
            ''' result goes to HandleQueryMessage instead of ProcessResponse.
            ''' </summary>
            Private Sub OnStandardQueryCompleted(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Remoting.StandardSearchManagement.QueryCompletedEventArgs)
                Try
                    If e.Cancelled Then
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationName(), ResourceStrings.LogMessages.StandardSearchQueryCompleted(), ResourceStrings.LogMessages.Cancelled()) 'Logs error message
                        _completedEvent.Set()
                        Exit Sub
                    End If
                    If Not e.Error Is Nothing Then
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationName(), ResourceStrings.LogMessages.StandardSearchQueryCompleted(), ResourceStrings.LogMessages.ErrorPrefix(), e.Error.Message) 'Logs error message
                        If Not e.Error.InnerException Is Nothing Then
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationName(), ResourceStrings.LogMessages.StandardSearchQueryCompleted(), e.Error.InnerException.Message) 'Logs error message
                        End If
                        _completedEvent.Set()
                        Exit Sub
                    End If
                    If Not e.Result Is Nothing Then
                        HandleQueryMessage(e.Result)
                    Else
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationName(), ResourceStrings.LogMessages.StandardSearchQueryCompleted(), ResourceStrings.LogMessages.NoResults()) 'Logs error message
                        _completedEvent.Set()
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.StandardSearchQueryCompleted(), ex.Message) 'Logs error message
                    _completedEvent.Set()
                End Try
            End Sub
#End Region
#Region "Parse Search Results"
            ' Description : Parses the search results
            Private Sub ProcessResponse(ByVal queryResultString As String)
                Try
                    ' Suspend and service-unavailable replies are retried while _retryCount is at
                    ' most 5. The thread sleeps 10 seconds, the count rises and ResumeSearch is
                    ' called without signalling _completedEvent. Traced from 0, the sixth such
                    ' reply raises the count to 6. A seventh no longer matches this branch and,
                    ' unless a later marker matches, reaches the final Else where the long
                    ' back-off runs.
                    If queryResultString.Contains(ResourceStrings.LogMessages.ResultsSuspend()) And _retryCount <= 5 Then
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), queryResultString)
                        Thread.Sleep(10000)
                        _retryCount += 1
                        ResumeSearch()
                    ElseIf queryResultString.Contains(ResourceStrings.LogMessages.ResultsServiceUnavailable()) And _retryCount <= 5 Then
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), queryResultString)
                        Thread.Sleep(10000)
                        _retryCount += 1
                        ResumeSearch()
                    ElseIf queryResultString.Contains(ResourceStrings.LogMessages.CommonResultNode()) Then ' Looks for CommonResult node in search results
                        ' A CommonResult reply resets the language to the default and is logged,
                        ' but it neither exits nor changes _retryCount. At a count of 0 the reply
                        ' is then parsed as results below. Otherwise it can at most change the
                        ' page size, and _completedEvent is not set.
                        _request.SearchQuery.UserLanguage = ResourceStrings.LogMessages.DefaultLanguage()
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), queryResultString)
                    ElseIf queryResultString.Contains(ResourceStrings.LogMessages.ResultsNoRowsReturned()) Then
                        ' A no-rows reply ends the page with no items collected.
                        _completedEvent.Set()
                        Exit Sub
                    ElseIf queryResultString.Contains(ResourceStrings.LogMessages.ConsolidatedResults()) Then
                        ' The reply is loaded as XML after XmlDeclaration is prepended. Only the
                        ' first ResultNode element is read, and its text replaces UserLanguage;
                        ' the page then ends without collecting rows.
                        Me._document = New XmlDocument()
                        Me._document.LoadXml(ResourceStrings.LogMessages.XmlDeclaration() & queryResultString)
                        Dim eleResults As XmlNodeList = Me._document.GetElementsByTagName(ResourceStrings.LogMessages.ResultNode())
                        If eleResults.Count > 0 Then 'Result node
                            _request.SearchQuery.UserLanguage = eleResults(0).InnerText 'Result node value
                        End If
                        _completedEvent.Set()
                        Exit Sub
                    ElseIf queryResultString.Contains(ResourceStrings.LogMessages.ResultsSoapBody()) Then
                        ' A reply with the SOAP body marker, and none of the markers tested before
                        ' it, also ends the page with nothing collected.
                        _completedEvent.Set()
                        Exit Sub
                    Else
                        ' Reached once suspend or unavailable retries have pushed _retryCount past
                        ' 5 and the reply matches no other marker. The count is reset, the thread
                        ' waits two minutes and this handler is detached from _queryService.
                        ' StartIndex then advances by 100 through _backoffTicks and the attempt
                        ' counter rises before the code chooses between a fresh StartSearch and
                        ' giving up.
                        If _retryCount > 5 Then
                            _retryCount = 0
                            Thread.Sleep(120000)
                            RemoveHandler _queryService.QueryCompleted, AddressOf OnEnterpriseQueryCompleted
                            ' Example: starting from 0, two back-off restarts make the StartIndex
                            ' set by RunQuery 200.
                            _backoffTicks += 100
                            _queryAttempts = _queryAttempts + 1
                            ' With _queryAttempts starting from 0, attempts 1 to 4 restart the
                            ' search and return without signalling. Attempt 5 onward ends the
                            ' wait.
                            If _queryAttempts < 5 Then
                                StartSearch(_request)
                                Exit Sub
                            Else
                                _completedEvent.Set()
                                Exit Sub
                            End If
                        End If
                        ' Any other unrecognised reply with the count at 5 or below is treated as
                        ' a results page, and clearing the count lets the parse block below run.
                        _retryCount = 0
                    End If
                    ' Parsing runs only when no retry is pending. After a retry branch the count
                    ' is between 1 and 6, and control drops to the page-size checks at the end
                    ' instead.
                    If _retryCount = 0 Then
                        Try
                            _recordNodes = Nothing
                            _document = New XmlDocument()
                            _document.LoadXml(ResourceStrings.LogMessages.XmlDeclaration() & queryResultString)
                            ' ValueNode elements are the result rows and TotalRowsNode elements
                            ' carry the overall hit count, and both lists come from the same
                            ' freshly loaded document.
                            _recordNodes = _document.GetElementsByTagName(ResourceStrings.LogMessages.ValueNode())
                            _itemNodes = _document.GetElementsByTagName(ResourceStrings.LogMessages.TotalRowsNode())
                            ' _hitCount and Action are reset to 0 first, so a reply without a
                            ' parsable total reports zero. Each TotalRowsNode is parsed in turn
                            ' and the last one that parses wins. A non-numeric one is logged and
                            ' keeps the previous value.
                            _hitCount = 0
                            _request.SearchQuery.Action = CStr(0)
                            If Not _itemNodes Is Nothing Then
                                For Each _currentNode2 In _itemNodes
                                    Try
                                        _hitCount = CLng(_currentNode2.InnerText)
                                        _request.SearchQuery.Action = CStr(_hitCount)
                                    Catch ex As Exception
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), ResourceStrings.LogMessages.RowValueError(), ex.Message)
                                    End Try
                                Next
                            End If

                        Catch ex As Exception
                            ' If loading the XML fails, _recordNodes stays Nothing from the reset
                            ' above. The row loop is then skipped, and the page is still signalled
                            ' complete below.
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), ResourceStrings.LogMessages.TotalRowsReturnedError(), ex.Message)
                        End Try
                        If Not _recordNodes Is Nothing Then
                            ' Iterates through the search results
                            For sprow As Integer = 0 To _recordNodes.Count - 1
                                ' Per-row defaults: a missing or empty property leaves its string
                                ' empty and its date at the Date default, and those defaults are
                                ' what FileInfo receives.
                                Dim tempRefiner As String = String.Empty
                                Dim tempPath As String = String.Empty
                                Dim tempTitle As String = String.Empty
                                Dim tempLastModifiedDateTime As Date = Nothing
                                Dim tempCreatedDateTime As Date = Nothing
                                Try

                                    Dim spResultNode As XmlElement = CType(_recordNodes.Item(sprow), XmlElement)
                                    If Not spResultNode Is Nothing Then
                                        ' Each property element is read by position: child 0 gives
                                        ' the name, upper-cased, and child 2 gives the value. Any
                                        ' exception while reading one property, such as one with
                                        ' fewer than three children, is logged, and only that
                                        ' property is skipped. Because names are upper-cased, the
                                        ' lookups below match only if the ResourceStrings keys are
                                        ' upper case.
                                        For Each xmlPropertyNode As XmlNode In spResultNode
                                            Try
                                                _fieldValues.Add(xmlPropertyNode.ChildNodes(0).InnerText.ToUpper(), xmlPropertyNode.ChildNodes(2).InnerText)
                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), ResourceStrings.LogMessages.AsyncPropertyError(), ex.Message)
                                            End Try
                                        Next
                                    End If
                                    If _fieldValues.ContainsKey(ResourceStrings.LogMessages.PathKey()) Then
                                        If Not String.IsNullOrEmpty(_fieldValues(ResourceStrings.LogMessages.PathKey())) Then
                                            tempPath = _fieldValues(ResourceStrings.LogMessages.PathKey())
                                        End If
                                    End If
                                    If _fieldValues.ContainsKey(ResourceStrings.LogMessages.TitleKey()) Then
                                        If Not String.IsNullOrEmpty(_fieldValues(ResourceStrings.LogMessages.TitleKey())) Then
                                            tempTitle = _fieldValues(ResourceStrings.LogMessages.TitleKey())
                                        End If
                                    End If
                                    If _fieldValues.ContainsKey(ResourceStrings.LogMessages.RefinersKey()) Then
                                        If Not String.IsNullOrEmpty(_fieldValues(ResourceStrings.LogMessages.RefinersKey())) Then
                                            tempRefiner = _fieldValues(ResourceStrings.LogMessages.RefinersKey())
                                        End If
                                    End If
                                    If _fieldValues.ContainsKey(ResourceStrings.LogMessages.CreatedDateTimeKey()) Then
                                        If Not String.IsNullOrEmpty(_fieldValues(ResourceStrings.LogMessages.CreatedDateTimeKey())) Then
                                            ' Only the first space-separated token is kept, which
                                            ' drops any time part, before Convert.ToDateTime
                                            ' parses it with the current culture. A value made
                                            ' only of spaces gives no tokens, stays unchanged and
                                            ' fails the conversion; that failure is logged and
                                            ' leaves the default date.
                                            Dim strDate As String = _fieldValues(ResourceStrings.LogMessages.CreatedDateTimeKey())
                                            Try
                                                Dim arrString() As String = strDate.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                                                If arrString.Length > 0 Then
                                                    strDate = arrString(0)
                                                End If
                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), ResourceStrings.LogMessages.TempCreatedDateTimeError(), strDate, ex.Message)
                                            End Try
                                            Try
                                                tempCreatedDateTime = Convert.ToDateTime(strDate)
                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), ResourceStrings.LogMessages.CreatedDateTimeError(), strDate, ex.Message)
                                            End Try
                                        End If
                                    End If
                                    If _fieldValues.ContainsKey(ResourceStrings.LogMessages.ModifiedDateTimeKey()) Then
                                        If Not String.IsNullOrEmpty(_fieldValues(ResourceStrings.LogMessages.ModifiedDateTimeKey())) Then
                                            ' Same first-token trimming and parsing as the created
                                            ' date, applied to the last-modified value.
                                            Dim strDate As String = _fieldValues(ResourceStrings.LogMessages.ModifiedDateTimeKey())
                                            Try
                                                Dim arrString() As String = strDate.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                                                If arrString.Length > 0 Then
                                                    strDate = arrString(0)
                                                End If
                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), ResourceStrings.LogMessages.TempModifiedDateTimeError(), strDate, ex.Message)
                                            End Try
                                            Try
                                                tempLastModifiedDateTime = Convert.ToDateTime(strDate)
                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), ResourceStrings.LogMessages.ModifiedDateTimeError(), strDate, ex.Message)
                                            End Try
                                        End If
                                    End If
                                    ' Checked after CreatedDateTimeKey, so when both keys hold
                                    ' parsable values this one overwrites tempCreatedDateTime.
                                    If _fieldValues.ContainsKey(ResourceStrings.LogMessages.CreatedKey()) Then
                                        If Not String.IsNullOrEmpty(_fieldValues(ResourceStrings.LogMessages.CreatedKey())) Then
                                            Dim tempCreated As String = _fieldValues(ResourceStrings.LogMessages.CreatedKey())
                                            Try
                                                Dim arrString() As String = tempCreated.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                                                If arrString.Length > 0 Then
                                                    tempCreated = arrString(0)
                                                End If
                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), ResourceStrings.LogMessages.TempCreatedError(), tempCreated, ex.Message)
                                            End Try
                                            Try
                                                tempCreatedDateTime = Convert.ToDateTime(tempCreated)
                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), ResourceStrings.LogMessages.CreatedError(), tempCreated, ex.Message)
                                            End Try
                                        End If
                                    End If
                                    Dim tempResult As New FileInfo(tempTitle, tempPath, tempCreatedDateTime, tempLastModifiedDateTime, tempRefiner)
                                    ' For titles containing AttachmentMarker, Tag is the title up
                                    ' to, but not including, the last TitleSeparator; a separator
                                    ' found last at index 12 gives the first 12 characters. If the
                                    ' separator is absent, LastIndexOf gives -1, Substring throws,
                                    ' and the row is logged and not collected.
                                    If tempTitle.Contains(ResourceStrings.LogMessages.AttachmentMarker()) Then
                                        tempResult.Tag = tempTitle.Substring(0, tempTitle.LastIndexOf(ResourceStrings.LogMessages.TitleSeparator()))
                                    End If
                                    ' Every row in the page gets the same Count: the total parsed
                                    ' from TotalRowsNode, not the row's position.
                                    tempResult.Count = _hitCount

                                    _request.OnCollect(tempResult) ' Collects the search results
                                Catch ex As Exception
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), ResourceStrings.LogMessages.PropertiesMissing(), ex.Message)

                                Finally
                                    ' Clearing in Finally gives each row an empty _fieldValues,
                                    ' whether the previous row succeeded or failed, so properties
                                    ' never carry over.
                                    _fieldValues.Clear()
                                End Try
                                ' The busy check runs after each row, so a stop request still lets
                                ' the current row be collected before the loop ends. The event is
                                ' then signalled as for a full page.
                                If _context.IsCollectionBusy Then
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ApplicationTitle(), ResourceStrings.LogMessages.InitializeResults(), ResourceStrings.LogMessages.CollectionStopped())
                                    Exit For
                                End If
                            Next
                        End If
                        _completedEvent.Set()
                    ElseIf _retryCount = 3 Then
                        ' These page-size cuts happen after the retry branch has already called
                        ' ResumeSearch. The third retry sets _pageSize to 10 and the fifth sets it
                        ' to 5, and RunQuery applies the value as RowLimit the next time it runs.
                        ' Other non-zero counts leave the size alone, and none of these paths sets
                        ' _completedEvent.
                        _pageSize = 10
                    ElseIf _retryCount = 5 Then
                        _pageSize = 5
                    End If
                Catch ex As Exception
                    ' Any unexpected failure, including one thrown by ResumeSearch or StartSearch
                    ' above, is logged and signals completion so the waiting thread is released.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ErrorSource(), ResourceStrings.LogMessages.InitializeResults(), ex.Message) ' Logs error message
                    _completedEvent.Set()
                End Try
            End Sub
#End Region
        End Class
    End Class
End Namespace
