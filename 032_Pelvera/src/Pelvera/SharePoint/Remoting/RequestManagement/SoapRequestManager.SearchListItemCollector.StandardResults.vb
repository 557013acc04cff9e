' Handles one reply from the search service, given as a string, and decides by substring tests
' whether to retry, pause and restart, stop, or parse it. When it parses, it loads the reply as
' XML and copies the TotalAvailable value into the query's Count. It then turns each Properties
' element into a SearchRequestResult that is handed to _collectRequest.OnCollect. _retryCount and
' _pauseCount carry the retry state between calls, and _searchCompletedSignal is set whenever the
' search counts as finished, releasing whoever waits on it. The file also declares a two-field
' structure q and the DefinitionType enum on SoapRequestManager.
Imports System.Threading
Imports System.Xml

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class SoapRequestManager


        Partial Private Class SearchListItemCollector

            ''' <summary>
            ''' Tests the reply for error markers in a fixed order. The first marker that matches
            ''' picks the branch, so a reply holding both ERROR_NO_RESULTS_FOUND and ERROR_BAD_QUERY
            ''' is handled as no results. Only when _retryCount ends at zero is the reply parsed
            ''' into hits.
            ''' </summary>
            Private Sub ProcessStandardSearchResult(ByVal searchResult As String)
                Try
                    ' A timeout reply is retried while _retryCount is 0 to 5, so at most six retries
                    ' happen before _retryCount reaches 6 and the longer pause below applies. The
                    ' timeout test runs before the COM test, so it wins when a reply contains
                    ' both.
                    Dim isMatch As Boolean = searchResult.Contains("System.ServiceProcess.TimeoutException") And Me._retryCount <= 5
                    If isMatch Then
                        Me._retryCount = (Me._retryCount + 1)
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", searchResult)
                        ' Blocks the calling thread for 10 seconds before RequestNextStandardResults is called again.
                        ' _retryCount stays non-zero, so this reply is not parsed and _searchCompletedSignal is not set
                        ' here.
                        Thread.Sleep(10000)
                        Me.RequestNextStandardResults()

                    Else
                        ' COM failures share _retryCount with timeouts, so the six retries are a
                        ' joint budget. For example, three timeouts followed by three COM errors
                        ' leave _retryCount at 6, and the next failure of either kind falls
                        ' through to the long pause.
                        isMatch = searchResult.Contains("System.Runtime.InteropServices.COMException") And Me._retryCount <= 5
                        If isMatch Then
                            Me._retryCount = (Me._retryCount + 1)
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", searchResult)
                            Thread.Sleep(10000)
                            Me.RequestNextStandardResults()

                        Else
                            'Added to handle invalid managed property exception in search baed backup/restore UI enhancements
                            isMatch = searchResult.Contains("Microsoft.Office.Server.Search.Query.InvalidPropertyException")
                            ' After the error message is stored, _retryCount is reset and the
                            ' branch does not return. Control therefore reaches the parsing block,
                            ' which reads whatever the reply holds and then sets
                            ' _searchCompletedSignal.
                            If isMatch Then
                                Me._collectRequest.SearchQuery.ErrorMessage = "Property doesn't exist or is used in a manner inconsistent with schema settings."
                                Me._retryCount = 0
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", searchResult)
                            Else

                                ' Ends the search at once, leaving the query's Count and the
                                ' previous _resultDocument as they were.
                                isMatch = searchResult.Contains("ERROR_NO_RESULTS_FOUND")
                                If isMatch Then
                                    Me._searchCompletedSignal.[Set]()
                                    Return
                                End If

                                isMatch = searchResult.Contains("ERROR_NO_RESPONSE")
                                If isMatch Then
                                    ' The reply is loaded so that a DebugErrorMessage can be read
                                    ' from it. If LoadXml throws here, the outer Catch logs the
                                    ' failure and still sets the signal.
                                    Me._resultDocument = New System.Xml.XmlDocument()
                                    Me._resultDocument.XmlResolver = Nothing
                                    Me._resultDocument.LoadXml(("<?xml version='1.0' encoding='utf-8' ?>" + searchResult))
                                    Dim debugMessages As XmlNodeList = _resultDocument.GetElementsByTagName("DebugErrorMessage")
                                    isMatch = debugMessages.Count > 0
                                    If isMatch Then
                                        ' Only the first DebugErrorMessage element is used. With
                                        ' none present, the query's ErrorMessage is left
                                        ' unchanged.
                                        Me._collectRequest.SearchQuery.ErrorMessage = debugMessages(0).InnerText
                                    End If

                                    Me._searchCompletedSignal.[Set]()
                                    Return
                                End If

                                ' A bad query ends the search without setting any error message.
                                isMatch = searchResult.Contains("ERROR_BAD_QUERY")
                                If isMatch Then
                                    Me._searchCompletedSignal.[Set]()
                                    Return
                                End If

                                ' Reached once six retries have been used. _pauseCount counts these 2
                                ' minute pauses and vedGhZ grows by 100 per pause, so after three
                                ' pauses it is 300 higher. Below 5, RestartCollect is called again; from 5
                                ' on, the wait is released.
                                isMatch = Me._retryCount > 5
                                If isMatch Then
                                    Me._retryCount = 0
                                    ' Blocks the calling thread for two minutes, on top of the
                                    ' 10-second sleeps spent by the six retries counted in
                                    ' _retryCount.
                                    Thread.Sleep(120000)
                                    ' The QueryCompleted handler is detached before the restart.
                                    ' This collector then gets no further QueryCompleted events
                                    ' from attachedSearchService unless RestartCollect attaches it
                                    ' again.
                                    RemoveHandler Me.attachedSearchService.QueryCompleted, AddressOf Me.CollectEnterpriseSearchResultCompleted
                                    Me.vedGhZ = (Me.vedGhZ + 100)
                                    Me._pauseCount = (Me._pauseCount + 1)

                                    ' With _pauseCount going 1, 2, 3, 4, the collect is restarted
                                    ' four times. The fifth pause sets the signal instead. Both
                                    ' branches return, so a reply that reaches this point is never
                                    ' parsed.
                                    isMatch = Me._pauseCount < 5
                                    If isMatch Then
                                        Me.RestartCollect(Me._collectRequest)
                                        Return
                                    End If

                                    isMatch = Me._pauseCount >= 5
                                    If isMatch Then
                                        Me._searchCompletedSignal.[Set]()
                                        Return
                                    End If

                                End If

                                ' Resetting _retryCount lets the parsing block below run.
                                Me._retryCount = 0
                            End If
                        End If
                    End If

                    ' The check reads _retryCount after any RequestNextStandardResults call above
                    ' has returned.
                    isMatch = (Me._retryCount = 0)
                    If isMatch Then
                        Try
                            ' _propertyNodes is cleared first so that if LoadXml throws, the test
                            ' further down skips the hit loop. The signal is then still set after
                            ' it.
                            Me._propertyNodes = Nothing
                            Me._resultDocument = New System.Xml.XmlDocument()
                            ' With no resolver, the document does not fetch external resources
                            ' while loading.
                            Me._resultDocument.XmlResolver = Nothing
                            Me._resultDocument.LoadXml(("<?xml version='1.0' encoding='utf-8' ?>" + searchResult))
                            Me._propertyNodes = _resultDocument.GetElementsByTagName("Properties")
                            Me._totalAvailableNodes = _resultDocument.GetElementsByTagName("TotalAvailable")
                            Me._totalAvailable = 0
                            ' Count is reset to "0" before the nodes are read, so a reply without
                            ' a TotalAvailable element reports zero.
                            Me._collectRequest.SearchQuery.Count = CStr(0)
                            isMatch = (Not (Me._totalAvailableNodes) Is Nothing)
                            If isMatch Then
                                ' Each node overwrites the total, so the last convertible node
                                ' wins. With nodes "40" and "x", the second fails CLng, is logged,
                                ' and 40 stays.
                                For Each countNode As XmlNode In Me._totalAvailableNodes
                                    Me._countNode = countNode
                                    Try
                                        Me._totalAvailable = CLng(Me._countNode.InnerText)
                                        Me._collectRequest.SearchQuery.Count = CStr(Me._totalAvailable)

                                    Catch ex As Exception
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", "Processing count node list", ex.Message)
                                    End Try
                                Next
                            End If

                        Catch ex As Exception
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", "Load search results into xml document", ex.Message)
                        End Try

                        Dim title As String = String.Empty, path As String = String.Empty, contentClass As String = String.Empty
                        Dim created As DateTime = DateTime.MinValue, modified As DateTime = DateTime.MinValue

                        isMatch = (Not (Me._propertyNodes) Is Nothing)
                        If isMatch Then
                            Dim propertiesElement As System.Xml.XmlElement
                            For index As Integer = 0 To (Me._propertyNodes.Count - 1)
                                ' The per-hit values are reset on every pass, so a hit lacking a
                                ' property gets the empty or MinValue default rather than the
                                ' previous hit's value.
                                title = String.Empty : path = String.Empty : contentClass = String.Empty
                                created = DateTime.MinValue : modified = DateTime.MinValue
                                Try
                                    ' GetElementsByTagName returns elements only, so this cast
                                    ' holds for each item in the list.
                                    propertiesElement = CType(Me._propertyNodes.Item(index), System.Xml.XmlElement)

                                    isMatch = (Not (propertiesElement) Is Nothing)
                                    If isMatch Then
                                        For Each propertyNode As XmlNode In propertiesElement
                                            Try
                                                ' Each property child is read as name at position 0
                                                ' and value at position 2, with the name upper-cased
                                                ' so "Title" and "TITLE" both match the lookups
                                                ' below. A property missing either child throws, is
                                                ' logged, and only that property is skipped.
                                                Me._hitPropertyValues.Add(propertyNode.ChildNodes(0).InnerText.ToUpper(), propertyNode.ChildNodes(2).InnerText)

                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", "Loading search results into dictionary", ex.Message)
                                            End Try
                                        Next
                                    End If

                                    isMatch = Me._hitPropertyValues.ContainsKey("TITLE")
                                    If isMatch Then
                                        ' An empty value is treated like a missing one and leaves
                                        ' the default in place.
                                        If Not (String.IsNullOrEmpty(Me._hitPropertyValues("TITLE"))) Then
                                            title = Me._hitPropertyValues("TITLE")
                                        End If
                                    End If

                                    isMatch = Me._hitPropertyValues.ContainsKey("PATH")
                                    If isMatch Then
                                        If Not (String.IsNullOrEmpty(Me._hitPropertyValues("PATH"))) Then
                                            path = Me._hitPropertyValues("PATH")
                                        End If
                                    End If

                                    isMatch = Me._hitPropertyValues.ContainsKey("CONTENTCLASS")
                                    If isMatch Then
                                        If Not (String.IsNullOrEmpty(Me._hitPropertyValues("CONTENTCLASS"))) Then
                                            contentClass = Me._hitPropertyValues("CONTENTCLASS")
                                        End If
                                    End If

                                    isMatch = Me._hitPropertyValues.ContainsKey("CREATED")
                                    If isMatch Then
                                        If Not (String.IsNullOrEmpty(Me._hitPropertyValues("CREATED"))) Then
                                            Dim createdValue As String = Me._hitPropertyValues("CREATED")
                                            Try
                                                ' The value is split on spaces and only the first
                                                ' token is kept. A value holding two space-separated
                                                ' entries is converted from its first entry alone.
                                                Dim createdParts As String() = createdValue.Split(New Char() {CType(" ", Char)}, StringSplitOptions.RemoveEmptyEntries)

                                                isMatch = createdParts.Length > 0
                                                If isMatch Then
                                                    createdValue = createdParts(0)
                                                End If

                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", "Handling multiple create date values", createdValue, ex.Message)
                                            End Try

                                            Try
                                                ' Convert.ToDateTime parses with the current
                                                ' culture. A value it cannot read is logged and
                                                ' leaves created at DateTime.MinValue.
                                                created = Convert.ToDateTime(createdValue)

                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", "Parsing created date", createdValue, ex.Message)
                                            End Try
                                        End If
                                    End If

                                    isMatch = Me._hitPropertyValues.ContainsKey("LASTMODIFIEDTIME")
                                    If isMatch Then
                                        If Not (String.IsNullOrEmpty(Me._hitPropertyValues("LASTMODIFIEDTIME"))) Then
                                            Dim modifiedValue As String = Me._hitPropertyValues("LASTMODIFIEDTIME")

                                            Try
                                                Dim modifiedParts As String() = modifiedValue.Split(New Char() {CType(" ", Char)}, StringSplitOptions.RemoveEmptyEntries)

                                                isMatch = modifiedParts.Length > 0
                                                If isMatch Then
                                                    modifiedValue = modifiedParts(0)
                                                End If

                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", "Handling multiple modified date values", modifiedValue, ex.Message)
                                            End Try

                                            Try
                                                ' Parsed the same way as the created value. A
                                                ' failure leaves modified at DateTime.MinValue.
                                                modified = Convert.ToDateTime(modifiedValue)

                                            Catch ex As Exception
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", "Parsing modified date", modifiedValue, ex.Message)
                                            End Try
                                        End If
                                    End If

                                    Dim result As New Pelvera.SharePoint.Remoting.Search.SearchRequestResult(path, title, created, modified, contentClass)
                                    ' Every hit from one reply carries the same ItemCount, which
                                    ' is the TotalAvailable read above.
                                    result.ItemCount = Me._totalAvailable
                                    Me._collectRequest.OnCollect(result)

                                Catch ex As Exception
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", "Loading search results into dictionary", ex.Message)

                                Finally
                                    ' Runs even when OnCollect or the cast throws, so the next hit
                                    ' always starts with an empty set of property values.
                                    Me._hitPropertyValues.Clear()
                                End Try

                                ' Cancellation is checked only after a hit has been passed to
                                ' OnCollect. The loop then stops and _searchCompletedSignal is still set below.
                                isMatch = Me._searchRequestManager.CancelRequested
                                If isMatch Then
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchListItemCollector", "ProcessStandardSearchResult", "Engine execution terminated due to user cancellation")
                                    Exit For
                                End If
                            Next
                        End If

                        ' Set after the last hit has been handed over, or after cancellation stops
                        ' the loop. It is also set when the XML failed to load and no hits were
                        ' read.
                        Me._searchCompletedSignal.[Set]()
                    Else
                        ' A retry is pending, so nothing is parsed and _searchCompletedSignal is not set. aeh becomes
                        ' 10 on the third retry and 5 on the fifth.
                        isMatch = Me._retryCount = 3
                        If isMatch Then
                            Me.aeh = 10

                        Else
                            isMatch = Me._retryCount = 5
                            If isMatch Then
                                Me.aeh = 5
                            End If
                        End If
                    End If

                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchItemCollector", "ProcessStandardSearchResult", ex.Message)
                    ' Any unexpected failure still sets _searchCompletedSignal, so a thread waiting on it is
                    ' released.
                    Me._searchCompletedSignal.[Set]()
                End Try
            End Sub

        End Class


        ''' <summary>
        ''' Holds two strings set together by the constructor. Its fields are public, so they can
        ''' also be changed one at a time after construction.
        ''' </summary>
        Private Structure q
            Public Editor As String
            Public Modified As String

            Public Sub New(ByVal editorValue As String, ByVal modifiedValue As String)
                Me.Editor = editorValue
                Me.Modified = modifiedValue
            End Sub
        End Structure


        ''' <summary>
        ''' The member values are written out explicitly, so reordering the members does not change
        ''' the integers they stand for.
        ''' </summary>
        Public Enum DefinitionType As Integer
            Web = 0
            SharePointGroup = 1
            RoleDefinition = 2
        End Enum

    End Class

End Namespace
