' Receives the completion callbacks of asynchronous search queries, turns enterprise search
' responses into SearchRequestResult objects passed to the collect request's OnCollect, and
' signals a waiting thread when collection ends. A completed query goes to one of the
' QueryCompleted handlers, which screen out cancellation, errors and empty results. Enterprise
' responses then go to ProcessEnterpriseSearchResult, which sorts the response text into retry,
' pause-and-restart, known-error or parse paths. _retryCount and _pauseCount persist across
' callbacks, so their limits span several responses. _collectRequest, _searchRequestManager,
' _hitPropertyValues and _searchCompletedSignal are used without null checks, so they need to be
' set before any query completes.
Imports System.Threading
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.EnterpriseSearchManagement
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class SoapRequestManager

        Partial Private Class SearchListItemCollector

            ''' <summary>
            ''' The request whose SearchQuery receives Count and ErrorMessage and whose OnCollect is
            ''' raised once per parsed hit; it is also what RestartCollect receives after a pause.
            ''' </summary>
            Private _collectRequest As ISearchCollectRequest
            ''' <summary>
            ''' Only its CancelRequested flag is read here, after each hit, to stop the hit loop
            ''' early.
            ''' </summary>
            Private _searchRequestManager As HttpRequestManager
            ''' <summary>
            ''' The service whose QueryCompleted event is wired to
            ''' CollectEnterpriseSearchResultCompleted; that handler is removed from it before each
            ''' pause-and-restart.
            ''' </summary>
            Private attachedSearchService As QueryService
            Private _totalAvailableNodes As XmlNodeList
            ''' <summary>
            ''' Used as the loop variable over _totalAvailableNodes, so after parsing it holds the
            ''' last TotalAvailable element.
            ''' </summary>
            Private _countNode As XmlNode
            ''' <summary>
            ''' Last TotalAvailable value that converted to a Long, reset to 0 for each parsed
            ''' response and copied into ItemCount of every hit from that response.
            ''' </summary>
            Private _totalAvailable As Long
            Private aeh As Long
            ''' <summary>
            ''' Grows by 100 on each pause-and-restart in ProcessEnterpriseSearchResult.
            ''' </summary>
            Private vedGhZ As Long
            ''' <summary>
            ''' Set lets one waiting thread through and then the event resets itself, so each path
            ''' that ends collection has to reach a Set for that waiter to return.
            ''' </summary>
            Private _searchCompletedSignal As AutoResetEvent
            ''' <summary>
            ''' Number of consecutive timeout or COM-exception retries; reset to 0 by any response
            ''' that is parsed and by the pause branch.
            ''' </summary>
            Private _retryCount As Integer
            ''' <summary>
            ''' Replaced with a new XmlDocument before each load, so no nodes carry over from an
            ''' earlier response.
            ''' </summary>
            Private _resultDocument As XmlDocument
            ''' <summary>
            ''' The Properties elements of the last loaded response, one per hit.
            ''' </summary>
            Private _propertyNodes As XmlNodeList
            ''' <summary>
            ''' Scratch map from uppercased property name to value for the hit being read. Add
            ''' rejects duplicate keys, so a repeated property name keeps its first value.
            ''' </summary>
            Private _hitPropertyValues As Dictionary(Of String, String)
            ''' <summary>
            ''' Count of pause-and-restart cycles; nothing here resets it, so the fifth pause ends
            ''' collection instead of restarting.
            ''' </summary>
            Private _pauseCount As Integer

#Region "Enterprise Search Management Sub Routine"
            ''' <summary>
            ''' Search Query result event.
            ''' </summary>
            Private Sub CollectEnterpriseSearchResultCompleted(ByVal sender As Object, ByVal e As QueryCompletedEventArgs)
                ' Every branch either hands the result to ProcessEnterpriseSearchResult, which then decides when to set _searchCompletedSignal,
                ' or sets _searchCompletedSignal itself. A thread waiting on _searchCompletedSignal is therefore released on cancel,
                ' error, empty result or exception. Cancelled and Error are tested before Result
                ' is read.
                Try
                    If e.Cancelled Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "CollectEnterpriseSearchResultCompleted", "Operation has been cancelled by the user")
                        Me._searchCompletedSignal.Set()
                    ElseIf Not (e.Error Is Nothing) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "CollectEnterpriseSearchResultCompleted", "Error result returned", e.Error.Message)
                        ' The inner exception's message is written as its own log entry, only when
                        ' one exists.
                        If Not e.Error.InnerException Is Nothing Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "CollectEnterpriseSearchResultCompleted", e.Error.InnerException.Message)
                        End If
                        Me._searchCompletedSignal.Set()
                    Else
                        If (Not e.Result Is Nothing) Then
                            Me.ProcessEnterpriseSearchResult(e.Result)
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "CollectEnterpriseSearchResultCompleted", "No error, but no result returned")
                            Me._searchCompletedSignal.Set()
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "CollectEnterpriseSearchResultCompleted", ex.Message)
                    Me._searchCompletedSignal.Set()
                End Try
            End Sub
            ''' <summary>
            ''' Standard Search Query result event.
            ''' </summary>
            Private Sub CollectStandardSearchResultCompleted(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Remoting.StandardSearchManagement.QueryCompletedEventArgs)
                ' Same rules as CollectEnterpriseSearchResultCompleted, but for the standard search service. A non-null result goes
                ' to ProcessStandardSearchResult instead.
                Try
                    If e.Cancelled Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "CollectStandardSearchResultCompleted", "Operation has been cancelled by the user")
                        Me._searchCompletedSignal.Set()
                    ElseIf Not (e.Error Is Nothing) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "CollectStandardSearchResultCompleted", "Error result returned", e.Error.Message)
                        If Not e.Error.InnerException Is Nothing Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "CollectStandardSearchResultCompleted", e.Error.InnerException.Message)
                        End If
                        Me._searchCompletedSignal.Set()
                    Else
                        If (Not e.Result Is Nothing) Then
                            ' Only enterprise responses go through the retry and parsing logic in
                            ' this file; standard results are handed off here.
                            Me.ProcessStandardSearchResult(e.Result)
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "CollectStandardSearchResultCompleted", "No error, but no result returned")
                            Me._searchCompletedSignal.Set()
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "CollectStandardSearchResultCompleted", ex.Message)
                    Me._searchCompletedSignal.Set()
                End Try
            End Sub
            ''' <summary>
            ''' Process query result.
            ''' </summary>
            Private Sub ProcessEnterpriseSearchResult(ByVal result As String)
                ' Any exception thrown outside the inner handlers, including from
                ' RequestNextSearchResults or RestartCollect, reaches the outer Catch, which
                ' releases the waiting thread.
                Try
                    ' _retryCount counts retries. A timeout or COM exception text retries while _retryCount is
                    ' 0 to 5, so there are at most six 10-second waits in a row. At 6 these texts
                    ' fall through to the _retryCount > 5 branch below. The thread running the
                    ' completion callback blocks during each Sleep.
                    If result.Contains("System.ServiceProcess.TimeoutException") And Me._retryCount <= 5 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", result)
                        Threading.Thread.Sleep(10000)
                        ' The count is raised before the new request so that, after
                        ' RequestNextSearchResults returns, the check further down sees a nonzero
                        ' count and skips parsing this error text. Example: the first timeout
                        ' moves the count from 0 to 1, and the sixth moves it from 5 to 6.
                        Me._retryCount += 1
                        Me.RequestNextSearchResults()
                    ElseIf result.Contains("System.Runtime.InteropServices.COMException") And Me._retryCount <= 5 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", result)
                        Threading.Thread.Sleep(10000)
                        Me._retryCount += 1
                        Me.RequestNextSearchResults()
                    ElseIf result.Contains("Microsoft.Office.Server.Search.Query.InvalidPropertyException") Then
                        ' The message is recorded but the method does not return. With _retryCount
                        ' at 0, the response still goes through parsing below, and the waiting
                        ' thread is released at the end.
                        Me._collectRequest.SearchQuery.ErrorMessage = ("Property doesn't exist or is used in a manner inconsistent with schema settings.")
                        Me._retryCount = 0
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", result)
                    ElseIf result.Contains("ERROR_NO_RESULTS_FOUND") Then
                        ' No hits: the thread is released without parsing and without setting
                        ' Count or ErrorMessage.
                        Me._searchCompletedSignal.Set()
                        Return
                    ElseIf result.Contains("ERROR_NO_RESPONSE") Then
                        ' The declaration is prepended because the response string is loaded as a
                        ' whole document. If result is not well-formed XML, LoadXml throws and the
                        ' outer Catch sets _searchCompletedSignal.
                        Me._resultDocument = New XmlDocument
                        Me._resultDocument.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & result)
                        Dim errorNodes As XmlNodeList = Me._resultDocument.GetElementsByTagName("DebugErrorMessage")
                        If errorNodes.Count > 0 Then
                            ' Only the first DebugErrorMessage text is kept; if there is none,
                            ' ErrorMessage is left as it was.
                            Me._collectRequest.SearchQuery.ErrorMessage = (errorNodes(0).InnerText)
                        End If
                        Me._searchCompletedSignal.Set()
                        Return
                    ElseIf result.Contains("ERROR_BAD_QUERY") Then
                        ' Ends collection with no parsing and no ErrorMessage set.
                        Me._searchCompletedSignal.Set()
                        Return
                    ElseIf Me._retryCount > 5 Then
                        Me._retryCount = 0
                        ' Waits two minutes on the callback thread before restarting or giving up.
                        Threading.Thread.Sleep(120000)

                        ' CollectEnterpriseSearchResultCompleted is detached from attachedSearchService before RestartCollect runs.
                        RemoveHandler Me.attachedSearchService.QueryCompleted, AddressOf Me.CollectEnterpriseSearchResultCompleted
                        Me.vedGhZ += 100

                        ' Example: with _pauseCount at 0 through 3 before this line, it becomes 1
                        ' through 4 and the collect is restarted. At 4 it becomes 5 and the
                        ' waiting thread is released instead, so at most four restarts happen.
                        Me._pauseCount += 1
                        If Me._pauseCount < 5 Then
                            ' Returns without setting _searchCompletedSignal here.
                            Me.RestartCollect(Me._collectRequest)
                            Return
                        Else
                            Me._searchCompletedSignal.Set()
                            Return
                        End If

                    Else
                        ' Any other response counts as a normal result. Resetting the counter is
                        ' what lets the parsing block below run.
                        Me._retryCount = 0
                    End If
                    ' Zero here means a response to parse; each retry path leaves the count
                    ' between 1 and 6.
                    If Me._retryCount = 0 Then

                        Try
                            Me._propertyNodes = Nothing
                            Me._resultDocument = New XmlDocument
                            ' If LoadXml throws, _propertyNodes stays Nothing, so the hit loop below does not
                            ' run on the list of an earlier call.
                            Me._resultDocument.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & result)
                            ' GetElementsByTagName searches the whole document at any depth, and
                            ' each Properties element found is treated as one hit.
                            Me._propertyNodes = Me._resultDocument.GetElementsByTagName("Properties")
                            Me._totalAvailableNodes = Me._resultDocument.GetElementsByTagName("TotalAvailable")
                            Me._totalAvailable = 0
                            ' Count is reset to "0" first, so a response without a TotalAvailable
                            ' element reports zero rather than an earlier response's total.
                            Me._collectRequest.SearchQuery.Count = CStr(0)
                            If Not (Me._totalAvailableNodes Is Nothing) Then
                                ' If several TotalAvailable elements exist, the last one that
                                ' converts wins, and one that fails CLng keeps the earlier value.
                                ' Example: texts "40" then "x" leave 40.
                                For Each Me._countNode In Me._totalAvailableNodes
                                    Try
                                        Me._totalAvailable = CLng(Me._countNode.InnerText)
                                        Me._collectRequest.SearchQuery.Count = CStr(Me._totalAvailable)
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", "Processing count node list", ex.Message)
                                    End Try
                                Next
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", "Load search results into xml document", ex.Message)
                        End Try

                        ' If loading failed, there are no hits to report, but the thread is still
                        ' released below.
                        If Not (Me._propertyNodes Is Nothing) Then
                            For index As Integer = 0 To Me._propertyNodes.Count - 1

                                ' Each value keeps its default (empty string or Date.MinValue)
                                ' when the property is missing, empty or fails to parse.
                                Dim title As String = String.Empty
                                Dim path As String = String.Empty
                                Dim contentClass As String = String.Empty
                                Dim createdDate As Date = Date.MinValue
                                Dim modifiedDate As Date = Date.MinValue
                                Try
                                    Dim propertiesElement As XmlElement = CType(Me._propertyNodes.Item(index), XmlElement)
                                    If Not (propertiesElement Is Nothing) Then
                                        For Each propertyNode As XmlNode In propertiesElement
                                            Try
                                                ' The first child of a property is taken as its name
                                                ' and the third as its value. If either child is
                                                ' missing, Item returns Nothing and InnerText
                                                ' throws. That property is logged and skipped, and
                                                ' the hit's other properties are still read.
                                                Me._hitPropertyValues.Add(propertyNode.ChildNodes.Item(0).InnerText.ToUpper, propertyNode.ChildNodes.Item(2).InnerText)
                                            Catch ex As Exception
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", "Loading search results into dictionary", ex.Message)
                                            End Try
                                        Next
                                    End If

                                    ' Keys were uppercased when added, so these lookups match
                                    ' whatever case the response used.
                                    If (Me._hitPropertyValues.ContainsKey("TITLE")) Then
                                        If Not (String.IsNullOrEmpty(Me._hitPropertyValues.Item("TITLE"))) Then
                                            title = Me._hitPropertyValues.Item("TITLE")
                                        End If
                                    End If

                                    If (Me._hitPropertyValues.ContainsKey("PATH")) Then
                                        If Not (String.IsNullOrEmpty(Me._hitPropertyValues.Item("PATH"))) Then
                                            path = Me._hitPropertyValues.Item("PATH")
                                        End If
                                    End If

                                    If (Me._hitPropertyValues.ContainsKey("CONTENTCLASS")) Then
                                        If Not (String.IsNullOrEmpty(Me._hitPropertyValues.Item("CONTENTCLASS"))) Then
                                            contentClass = Me._hitPropertyValues.Item("CONTENTCLASS")
                                        End If
                                    End If

                                    If (Me._hitPropertyValues.ContainsKey("CREATED")) Then
                                        If Not (String.IsNullOrEmpty(Me._hitPropertyValues.Item("CREATED"))) Then
                                            Dim createdValue As String = Me._hitPropertyValues.Item("CREATED")
                                            Try
                                                ' Only the first space-separated token is kept, so a
                                                ' multi-value field is reduced to its first value,
                                                ' and a date followed by a time keeps only the date
                                                ' part. Convert.ToDateTime then parses with the
                                                ' current culture.
                                                Dim parts As String() = createdValue.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                                                If parts.Length > 0 Then createdValue = parts(0)
                                            Catch ex As Exception
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", "Handling multiple create date values", createdValue, ex.Message)
                                            End Try
                                            Try
                                                createdDate = Convert.ToDateTime(createdValue)
                                            Catch ex As Exception
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", "Parsing created date", createdValue, ex.Message)
                                            End Try
                                        End If
                                    End If

                                    If (Me._hitPropertyValues.ContainsKey("LASTMODIFIEDTIME")) Then
                                        If Not (String.IsNullOrEmpty(Me._hitPropertyValues.Item("LASTMODIFIEDTIME"))) Then
                                            Dim modifiedValue As String = Me._hitPropertyValues.Item("LASTMODIFIEDTIME")
                                            Try
                                                ' Same first-token rule as the created date.
                                                Dim parts As String() = modifiedValue.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                                                If parts.Length > 0 Then modifiedValue = parts(0)
                                            Catch ex As Exception
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", "Handling multiple modified date values", modifiedValue, ex.Message)
                                            End Try
                                            Try
                                                modifiedDate = Convert.ToDateTime(modifiedValue)
                                            Catch ex As Exception
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", "Parsing modified date", modifiedValue, ex.Message)
                                            End Try
                                        End If
                                    End If

                                    ' Built even when every property is missing, so such a hit is
                                    ' still reported, with empty strings and MinValue dates.
                                    Dim searchResult As New SearchRequestResult(path, title, createdDate, modifiedDate, contentClass)
                                    ' For paths containing ?ID=, the list URL is everything before
                                    ' the last slash. Example:
                                    ' "/sites/a/Lists/Tasks/DispForm.aspx?ID=4" gives
                                    ' "/sites/a/Lists/Tasks". A path with no slash makes Substring
                                    ' throw, so that hit is logged and not passed to OnCollect.
                                    If path.Contains("?ID=") Then
                                        searchResult.ListUrl = path.Substring(0, path.LastIndexOf("/"))
                                    End If
                                    ' ItemCount is the response's total, the same for every hit in
                                    ' it, not the hit's position.
                                    searchResult.ItemCount = Me._totalAvailable
                                    ''Fire collect event
                                    Me._collectRequest.OnCollect(searchResult)

                                Catch ex As Exception
                                    ' A failure on one hit is logged, and the loop moves on to the
                                    ' next hit.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", "Processing search responses", ex.Message)
                                Finally
                                    ' _hitPropertyValues is shared across hits, so clearing it here keeps one
                                    ' hit's properties out of the next, even when processing
                                    ' failed.
                                    Me._hitPropertyValues.Clear()
                                End Try

                                ' This is checked after each hit. Cancelling stops further hits
                                ' but still reaches the _searchCompletedSignal.Set below.
                                If Me._searchRequestManager.CancelRequested Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessEnterpriseSearchResult", "Engine execution terminated due to user cancellation")
                                    Exit For
                                End If
                            Next
                        End If

                        ' Reached after all hits, after a cancellation and when loading failed.
                        Me._searchCompletedSignal.Set()

                    Else
                        ' On the retry paths _searchCompletedSignal is not set. aeh changes only when the retry count
                        ' reaches 3 (to 10) or 5 (to 5).
                        If Me._retryCount = 3 Then
                            Me.aeh = 10
                        ElseIf Me._retryCount = 5 Then
                            Me.aeh = 5
                        End If
                    End If
                Catch ex As Exception
                    ' Logs anything not handled above and releases the waiter, so a failure here
                    ' does not leave the waiting thread blocked.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchItemCollector", "ProcessEnterpriseSearchResult", ex.Message)
                    Me._searchCompletedSignal.Set()
                End Try
            End Sub
#End Region

        End Class

    End Class

End Namespace
