' Turns one reply message from a query service into collected file records, or decides to retry,
' restart or stop. HandleQueryMessage first checks the text against several resource strings. Some
' of them trigger a paused RunQuery retry counted in _retryCount, some set
' _request.SearchQuery.jav or simply finish, and too many retries restart the whole search through
' StartSearch. Otherwise the message is loaded as XML and a hit count is read into _hitCount and
' jau. Each record's properties are gathered in the shared _fieldValues, turned into a
' SearchQueries.FileInfo and handed to _request.OnCollect. The parse, finish and give-up paths set
' _completedEvent, while the retry path leaves it unset.
Imports Pelvera.Windows.Application.Logging

Namespace App.SharePointSync
Partial Public Class ListCollector
    Partial Private Class MembershipLoader

        ''' <summary>
        ''' Fields such as _retryCount and _queryAttempts keep their values between calls, so the
        ''' branch taken depends on earlier messages as well as this one.
        ''' </summary>
        Private Sub HandleQueryMessage(ByVal message As String)
            Try
                Dim messageNodes As Xml.XmlNodeList
                Dim createdValue As DateTime
                Dim ownerValue As String
                Dim modifiedValue As DateTime

                Dim titleValue As String
                Dim pathValue As String

                ' A matching message is retried while _retryCount is at most 5: the count goes up,
                ' the message is logged, the thread blocks for 10 seconds and RunQuery is called
                ' again. The count therefore reaches 6 at most, and from then on these texts no
                ' longer retry.
                If message.Contains(ResourceStrings.LogMessages.ifq()) And _retryCount <= 5 Then
                    _retryCount = _retryCount + 1
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), message)
                    System.Threading.Thread.Sleep(10000)
                    RunQuery()


                ElseIf message.Contains(ResourceStrings.LogMessages.ift()) And _retryCount <= 5 Then

                    ' Same retry rule for a second resource text; both texts share one counter, so
                    ' mixed retries together stop once it reaches 6.
                    _retryCount = _retryCount + 1
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), message)
                    System.Threading.Thread.Sleep(10000)
                    RunQuery()
                ElseIf message.Contains(ResourceStrings.LogMessages.ifu()) Then
                    ' Only updates jav and logs, and _retryCount is left as it is. When the count
                    ' is 0, the message still falls into the parsing block below and the event is
                    ' set there.
                    _request.SearchQuery.jav = ResourceStrings.LogMessages.ifv()
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), message)
                ElseIf message.Contains(ResourceStrings.LogMessages.ifw()) Then
                    ' These texts end handling at once without parsing any records.
                    _completedEvent.Set()
                    Exit Sub
                ElseIf message.Contains(ResourceStrings.LogMessages.ifx()) Then

                    ' A new document replaces any earlier one in _document, with the hfw text
                    ' prepended before loading. Only the first ify element is read, and when there
                    ' is none, jav keeps its old value.
                    _document = New Xml.XmlDocument()
                    _document.LoadXml(ResourceStrings.LogMessages.hfw() + message)
                    messageNodes = _document.GetElementsByTagName(ResourceStrings.LogMessages.ify())
                    If messageNodes.Count > 0 Then
                        _request.SearchQuery.jav = messageNodes.Item(0).InnerText
                    End If

                    _completedEvent.Set()
                    Exit Sub
                ElseIf message.Contains(ResourceStrings.LogMessages.ifz()) Then

                    _completedEvent.Set()
                    Exit Sub

                ElseIf _retryCount > 5 Then
                    ' Give-up branch, reached when _retryCount exceeds 5 and no earlier text
                    ' matched. Example: after six retries the count is 6, so the counter resets,
                    ' the thread blocks for two minutes, _backoffTicks grows by 100 and
                    ' _queryAttempts by 1.
                    _retryCount = 0
                    System.Threading.Thread.Sleep(120000)
                    ' The completion handler is detached first. When attempts run out it stays
                    ' detached, so later QueryCompleted events no longer reach
                    ' OnEnterpriseQueryCompleted.
                    RemoveHandler _queryService.QueryCompleted, AddressOf OnEnterpriseQueryCompleted
                    _backoffTicks = _backoffTicks + 100
                    _queryAttempts = _queryAttempts + 1

                    ' StartSearch runs again only while the incremented attempt count is below 5;
                    ' otherwise the event is set and collection stops.
                    If _queryAttempts < 5 Then
                        StartSearch(_request)
                        Exit Sub
                    Else
                        _completedEvent.Set()
                        Exit Sub
                    End If
                Else
                    ' Any other message while the count is at most 5 resets it to 0, which sends
                    ' control into the parsing block below.
                    _retryCount = 0
                End If

                ' Parsing happens only when _retryCount is 0, that is after the reset above or
                ' after the jav update with no pending retries.
                If (_retryCount = 0) Then

                    Try

                        ' Clearing _recordNodes first means a load failure leaves it Nothing, so
                        ' records from a previous message are never collected a second time.
                        _recordNodes = Nothing
                        _document = New Xml.XmlDocument()
                        _document.LoadXml(ResourceStrings.LogMessages.hfw() + message)

                        _recordNodes = _document.GetElementsByTagName(ResourceStrings.LogMessages.hzc())
                        _itemNodes = _document.GetElementsByTagName(ResourceStrings.LogMessages.iga())

                        ' jau and _hitCount start at 0 for each message. Every iga element is
                        ' converted in turn, so the last one that converts wins; a value that
                        ' fails conversion is logged and leaves the earlier number in place.
                        _hitCount = 0
                        _request.SearchQuery.jau = 0

                        If Not _itemNodes Is Nothing Then

                            For Each _currentNode2 In _itemNodes

                                Try
                                    _hitCount = CType(_currentNode2.InnerText, Int64)
                                    _request.SearchQuery.jau = _hitCount
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), ResourceStrings.LogMessages.igb(), ex.Message)
                                End Try
                            Next
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), ResourceStrings.LogMessages.igc(), ex.Message)

                    End Try

                    pathValue = String.Empty
                    titleValue = String.Empty
                    ownerValue = String.Empty
                    createdValue = DateTime.MinValue
                    modifiedValue = DateTime.MinValue

                    If Not _recordNodes Is Nothing Then

                        For index As Integer = 0 To _recordNodes.Count - 1
                            ' Each record starts from empty strings and DateTime.MinValue, so a
                            ' missing or unparsable field never carries over from the previous
                            ' record.
                            pathValue = String.Empty
                            titleValue = String.Empty
                            ownerValue = String.Empty
                            createdValue = DateTime.MinValue
                            modifiedValue = DateTime.MinValue

                            Try
                                ' A node that is not an element fails here, and that record is
                                ' logged and skipped.
                                Dim resultElement As Xml.XmlElement = _recordNodes.Item(index)

                                If Not resultElement Is Nothing Then

                                    For Each propertyNode As Xml.XmlNode In resultElement
                                        Try
                                            ' Each property node gives its first child's text,
                                            ' upper-cased, as the key and its third child's text
                                            ' as the value. A node with fewer than three children,
                                            ' or an Add that throws, is logged and skipped while
                                            ' the rest of the record still loads.
                                            _fieldValues.Add(propertyNode.ChildNodes(0).InnerText.ToUpper, propertyNode.ChildNodes(2).InnerText)
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), ResourceStrings.LogMessages.igd(), ex.Message)
                                        End Try
                                    Next
                                End If

                                ' Keys were stored upper-cased, so these lookup texts only match
                                ' in that form. An empty value is treated the same as an absent
                                ' one.
                                If _fieldValues.ContainsKey(ResourceStrings.LogMessages.hzd()) AndAlso Not String.IsNullOrEmpty(_fieldValues.Item(ResourceStrings.LogMessages.hzd())) Then
                                    pathValue = _fieldValues.Item(ResourceStrings.LogMessages.hzd())
                                End If

                                If _fieldValues.ContainsKey(ResourceStrings.LogMessages.hze()) AndAlso Not String.IsNullOrEmpty(_fieldValues.Item(ResourceStrings.LogMessages.hze())) Then
                                    titleValue = _fieldValues.Item(ResourceStrings.LogMessages.hze())
                                End If

                                If _fieldValues.ContainsKey(ResourceStrings.LogMessages.hzf()) AndAlso Not String.IsNullOrEmpty(_fieldValues.Item(ResourceStrings.LogMessages.hzf())) Then
                                    ownerValue = _fieldValues.Item(ResourceStrings.LogMessages.hzf())
                                End If

                                If _fieldValues.ContainsKey(ResourceStrings.LogMessages.ige()) AndAlso Not String.IsNullOrEmpty(_fieldValues.Item(ResourceStrings.LogMessages.ige())) Then
                                    Dim createdText As String = _fieldValues.Item(ResourceStrings.LogMessages.ige())

                                    Try
                                        ' Only the first space-separated token is kept before
                                        ' conversion, so a date followed by a time keeps just the
                                        ' date and loses the time of day. If conversion fails,
                                        ' createdValue stays DateTime.MinValue and the record is
                                        ' still collected.
                                        Dim createdParts As String() = createdText.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

                                        If createdParts.Length > 0 Then
                                            createdText = createdParts(0)
                                        End If
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), ResourceStrings.LogMessages.igf(), createdText, ex.Message)
                                    End Try
                                    Try
                                        createdValue = Convert.ToDateTime(createdText)
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), ResourceStrings.LogMessages.igg(), createdText, ex.Message)
                                    End Try

                                End If

                                If _fieldValues.ContainsKey(ResourceStrings.LogMessages.hzh()) AndAlso Not String.IsNullOrEmpty(_fieldValues.Item(ResourceStrings.LogMessages.hzh())) Then
                                    Dim modifiedText As String = _fieldValues.Item(ResourceStrings.LogMessages.hzh())
                                    Try
                                        ' Same trimming and MinValue fallback as for createdValue.
                                        Dim modifiedParts As String() = modifiedText.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

                                        If modifiedParts.Length > 0 Then
                                            modifiedText = modifiedParts(0)
                                        End If
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), ResourceStrings.LogMessages.igh(), modifiedText, ex.Message)
                                    End Try
                                    Try
                                        modifiedValue = Convert.ToDateTime(modifiedText)
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), ResourceStrings.LogMessages.igi(), modifiedText, ex.Message)
                                    End Try

                                End If

                                ' Every record gets the same Count, the message-wide _hitCount,
                                ' rather than a per-record figure.
                                Dim fileItem As SearchQueries.FileInfo = New SearchQueries.FileInfo(titleValue, pathValue, createdValue, modifiedValue, ownerValue)
                                fileItem.Count = _hitCount
                                _request.OnCollect(fileItem)


                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), ResourceStrings.LogMessages.igd(), ex.Message)

                            Finally
                                ' Cleared on success and failure alike, so the next record's Add
                                ' calls start from an empty set.
                                _fieldValues.Clear()
                            End Try

                            ' Checked after each record. When busy, the remaining records are
                            ' skipped, but the event is still set below.
                            If _context.IsCollectionBusy Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ifr(), ResourceStrings.LogMessages.ifs(), ResourceStrings.LogMessages.igj())
                                Exit For
                            End If

                        Next
                    End If

                    _completedEvent.Set()
                    Exit Sub

                ElseIf _retryCount = 3 Then
                    ' Reached only after a retry above, so RunQuery has already run before the
                    ' page size changes. Example: the third retry message sets _retryCount to 3
                    ' and _pageSize to 10, and the fifth sets the page size to 5.
                    _pageSize = 10
                    Exit Sub
                ElseIf _retryCount = 5 Then
                    _pageSize = 5
                End If
            Catch ex As Exception
                ' Any unexpected failure is logged and still sets the event, so a waiting caller
                ' is released.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.igk(), ResourceStrings.LogMessages.ifs(), ex.Message)
                _completedEvent.Set()
            End Try
        End Sub


    End Class
 
    ''' <summary>
    ''' Pairs a field name with its value; the constructor sets both together.
    ''' </summary>
    Private Structure FieldValue
        Public Name As String
        Public Value As String
        Public Sub New(ByVal fieldName As String, ByVal fieldValue As String)
            Name = fieldName
            Value = fieldValue
        End Sub
    End Structure

    Public Enum DefinitionType
        Web
        SharePointGroup
        RoleDefinition
    End Enum

End Class
End Namespace
