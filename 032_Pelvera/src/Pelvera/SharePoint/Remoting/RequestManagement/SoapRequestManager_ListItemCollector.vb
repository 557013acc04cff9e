' Processes one page of a SharePoint Lists web service reply at a time and turns each row under
' rs:data into a result that is handed to the collect request. It keeps paging by writing the
' server's next position back into queryOptionsNode and calling SendCollectListItemRequest again.
' Paging stops when there are no more pages, or on suspend, cancel or error, and each of these
' endings calls OnEndCollect once and sets collectCompleted. requestSequence and responseSequence
' decide whether a reply is handled at all. ListItemCollectorCache compares a new request with a
' stored URL, list GUID and view-field XML to decide whether earlier results can be reused.
Imports System.Collections.Generic
Imports System.Xml
Imports System.Net
Imports System.Web
Imports System.Globalization
Imports System.Threading

Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports System.ServiceModel

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class SoapRequestManager

        Partial Private Class ListItemCollector
            Implements IDisposable

            ''' <summary>
            ''' Receives every callback: OnCollect for each delivered row, OnIgnore for non-folders
            ''' in folder-only mode, and OnEndCollect once when collection stops.
            ''' </summary>
            Private collectRequest As IListItemCollectRequest
            ''' <summary>
            ''' If either includeFolders or collectFolderItems is True, folder rows pass the filter
            ''' in the parsed path; if both are False, folders are skipped and counted.
            ''' </summary>
            Private includeFolders As Boolean
            Private requestManager As HttpRequestManager
            Private listsService As Pelvera.SharePoint.Remoting.ListManagement.Lists
            Private viewsService As Pelvera.SharePoint.Remoting.ViewManagement.Views
            Private siteDataService As Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData
            ''' <summary>
            ''' queryXmlDoc, resultXmlDoc and viewFieldsXmlDoc are released once paging finishes;
            ''' resultXmlDoc is cleared with RemoveAll before each follow-up request.
            ''' </summary>
            Private queryXmlDoc As XmlDocument
            Private resultXmlDoc As XmlDocument
            Private viewFieldsXmlDoc As XmlDocument
            ''' <summary>
            ''' Rebuilt after each page with the Paging position, the Folder element and
            ''' extraQueryOptions, so the next request continues where this page ended.
            ''' </summary>
            Private queryOptionsNode As XmlElement
            Private queryNode As XmlElement
            Private viewFieldsNode As XmlElement
            Private rowLimitNode As XmlElement
            Private collectViewFieldsNode As XmlElement
            ''' <summary>
            ''' The DataRow path walks these field elements to fill one column per view field.
            ''' </summary>
            Private viewFieldsList As XmlNode
            ''' <summary>
            ''' The culture used to reformat DateTime field values in the DataRow path.
            ''' </summary>
            Private localeId As Integer
            ''' <summary>
            ''' metadataSet is attached to every DataRow result; itemTable inside it holds only the
            ''' row being delivered at that moment.
            ''' </summary>
            Private metadataSet As DataSet
            Private fieldsTable As DataTable
            Private itemTable As DataTable
            Private fieldRow As DataRow
            Private itemRow As DataRow
            ''' <summary>
            ''' Maps a field name to its type name; the DataRow path uses it to decide whether to
            ''' strip a "n;#" prefix and whether to reformat a date.
            ''' </summary>
            Friend fieldTypes As Hashtable
            Private folderUrl As String
            ''' <summary>
            ''' Base path for a made-up FileRef of the form "{listRootUrl}/{id}_.000" when a row has
            ''' no ows_FileRef.
            ''' </summary>
            Private listRootUrl As String
            ''' <summary>
            ''' itemCount is the ItemCount attribute of the current page; totalItemCount adds these
            ''' up across pages and is written to the log when a page fails.
            ''' </summary>
            Private itemCount As Integer
            Private totalItemCount As Integer
            ''' <summary>
            ''' A reply is handled only when responseSequence equals requestSequence;
            ''' requestSequence is set to 0 before each follow-up request.
            ''' </summary>
            Private requestSequence As Integer
            Private responseSequence As Integer
            Private listType As Integer
            Private baseType As Integer
            Private listUrl As String
            Private requestPending As Boolean
            Private extraQueryOptions As String
            ''' <summary>
            ''' Set from the presence of ListItemCollectionPositionNext, and cleared by parse errors
            ''' and cancel; it decides whether another page is requested.
            ''' </summary>
            Private hasMoreItems As Boolean
            Private requestStartTime As DateTime
            Private isCollecting As Boolean
            ''' <summary>
            ''' Set on every path that ends the collection (suspend, complete, cancel, error), so a
            ''' caller waiting on it is released.
            ''' </summary>
            Private collectCompleted As AutoResetEvent
            Private collectFolderItems As Boolean
            Private disposedValue As Boolean

            ''' <summary>
            ''' Handles one reply in two phases: it first reads the page header and prepares the
            ''' next page's query options, then it turns the rows into results. A Finally block then
            ''' picks exactly one next step: stop for suspend, send the next page, or finish. Errors
            ''' that no inner handler catches end the collection with EndByError.
            ''' </summary>
            Private Function CollectListItemCompleted()
                Dim dataNode As XmlElement = Nothing
                Try
                    ' A reply whose sequence does not match is dropped with no callback and no
                    ' signal.
                    If responseSequence = requestSequence Then
                        requestPending = False
                        Try
                            queryNode = Nothing
                            dataNode = resultXmlDoc.DocumentElement("rs:data")
                            ' If rs:data or ItemCount is missing, this throws and the general
                            ' catch below stops paging.
                            itemCount = CInt(dataNode.Attributes("ItemCount").Value)
                            totalItemCount = totalItemCount + itemCount
                            If dataNode.HasAttribute("ListItemCollectionPositionNext") Then
                                Dim positionNext As String = dataNode.Attributes("ListItemCollectionPositionNext").Value
                                ' HTML encoding makes the value legal inside an XML attribute, so
                                ' a position containing "&" becomes "&amp;" before it is passed
                                ' through StringFormat.DoubleQuotes and placed as the Paging
                                ' attribute.
                                positionNext = HttpUtility.HtmlEncode(positionNext)
                                positionNext = StringFormat.DoubleQuotes("" & positionNext & "")
                                positionNext = "<Paging ListItemCollectionPositionNext=" & positionNext & "/>"
                                ' Assigning InnerXml replaces all earlier options, so Folder and
                                ' extraQueryOptions are appended again on the next line to keep
                                ' them on every page.
                                queryOptionsNode.InnerXml = positionNext
                                With queryOptionsNode
                                    .InnerXml = .InnerXml & "<Folder>" & HttpUtility.HtmlEncode(folderUrl) & "</Folder>" & extraQueryOptions
                                End With
                                hasMoreItems = True
                            Else
                                hasMoreItems = False
                            End If
                        Catch ex As WebException
                            hasMoreItems = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem(timeout)", ex.Message)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem(timeout)", ex.Status.ToString())
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem(timeout)", "Process has been quited at [" & CStr(totalItemCount) & "] items")
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem(timeout)", "Process has been quited at [" & queryOptionsNode.InnerXml & "]")
                        Catch ex As Exception
                            hasMoreItems = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem", ex.Message)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem", "Process has been quited at [" & CStr(totalItemCount) & "] items")
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem", "Process has been quited at [" & queryOptionsNode.InnerXml & "]")
                        End Try

                        If responseSequence = requestSequence Then
                            Try
                                ' Raw XML mode wraps every row unchanged, with no folder filter,
                                ' and reports the full page ItemCount as the batch size.
                                If collectRequest.CollectResultType = RequestResultType.RawXml Then
                                    For Each rawNode As XmlElement In dataNode.ChildNodes
                                        Dim rawResult As New ListItemRequestResultEx(rawNode)
                                        rawResult.BatchItemCount = itemCount
                                        collectRequest.OnCollect(rawResult)
                                    Next
                                Else
                                    Dim itemName As String = String.Empty
                                    Dim itemTitle As String = String.Empty
                                    ' Counts rows dropped by the folder filter on this page, so
                                    ' later results report a smaller batch size.
                                    Dim skippedCount As Integer = 0
                                    Dim itemId As String = CStr(0)
                                    For Each itemNode As XmlElement In dataNode.ChildNodes
                                        itemTitle = String.Empty
                                        itemName = String.Empty
                                        Dim fileRef As String = String.Empty
                                        itemId = CStr(0)
                                        Dim isFolder As Boolean
                                        ' Only ows_FSObjType can mark a row as a folder, for
                                        ' example a value ending in ";#1"; the other two branches
                                        ' leave isFolder False.
                                        If itemNode.HasAttribute("ows_FSObjType") Then
                                            Dim objectType As String = itemNode.Attributes("ows_FSObjType").Value
                                            isFolder = objectType.EndsWith(";#1")
                                        ElseIf itemNode.HasAttribute("ows_DocIcon") Then
                                            isFolder = Not itemNode.HasAttribute("ows_DocIcon")
                                        Else
                                            isFolder = False
                                        End If
                                        ' Rows without ows_ID keep the id "0", which then shows up
                                        ' in any made-up FileRef.
                                        If itemNode.HasAttribute("ows_ID") Then itemId = itemNode.Attributes("ows_ID").Value

                                        ' A row passes if folders are allowed, if it is not a
                                        ' folder, or if folder items are collected; otherwise it
                                        ' only increments skippedCount.
                                        If includeFolders OrElse Not isFolder OrElse collectFolderItems Then
                                            If itemNode.HasAttribute("ows_FileRef") Then
                                                fileRef = itemNode.Attributes("ows_FileRef").Value
                                                ' Keeps the text after the first '#' and adds a
                                                ' leading slash: "5;#sites/docs/a.txt" becomes
                                                ' "/sites/docs/a.txt", and the name becomes "a.txt".
                                                ' With no '#', IndexOf gives -1, so the whole value
                                                ' is kept.
                                                fileRef = "/" & fileRef.Substring(fileRef.IndexOf("#"c) + 1)
                                                itemName = fileRef.Substring(fileRef.LastIndexOf("/"c) + 1)
                                            End If
                                            If itemNode.HasAttribute("ows_FileLeafRef") Then
                                                ' FileLeafRef takes priority over the name taken
                                                ' from FileRef. A leaf ending in ".000" is an item
                                                ' placeholder rather than a file, so a title is
                                                ' looked for in the order Title, LinkTitle,
                                                ' LinkFilename, NameOrTitle. Failing those, the name
                                                ' becomes the text after the first comma of ows_URL.
                                                itemName = itemNode.Attributes("ows_FileLeafRef").Value
                                                itemName = itemName.Substring(itemName.IndexOf("#"c) + 1)
                                                If itemName.EndsWith(".000", StringComparison.InvariantCultureIgnoreCase) Then
                                                    If itemNode.HasAttribute("ows_Title") Then
                                                        itemTitle = itemNode.Attributes("ows_Title").Value
                                                    ElseIf itemNode.HasAttribute("ows_LinkTitle") Then
                                                        itemTitle = itemNode.Attributes("ows_LinkTitle").Value
                                                    ElseIf itemNode.HasAttribute("ows_LinkFilename") Then
                                                        itemTitle = itemNode.Attributes("ows_LinkFilename").Value
                                                    ElseIf itemNode.HasAttribute("ows_NameOrTitle") Then
                                                        itemTitle = itemNode.Attributes("ows_NameOrTitle").Value
                                                    ElseIf itemNode.HasAttribute("ows_URL") Then
                                                        itemName = itemNode.Attributes("ows_URL").Value
                                                        itemName = itemName.Substring(itemName.IndexOf(","c) + 1)
                                                    End If
                                                End If
                                            Else
                                                ' Without FileLeafRef, the first attribute present
                                                ' in this chain supplies the name and sometimes the
                                                ' title. An Author value "3;#Jane" gives "Jane", and
                                                ' a URLwMenu value keeps only the text after the
                                                ' first comma.
                                                If itemNode.HasAttribute("ows_LinkTitle") Then
                                                    itemTitle = itemNode.Attributes("ows_LinkTitle").Value
                                                    itemName = itemTitle
                                                ElseIf itemNode.HasAttribute("ows_LinkFilename") Then
                                                    itemName = itemNode.Attributes("ows_LinkFilename").Value
                                                ElseIf itemNode.HasAttribute("ows_NameOrTitle") Then
                                                    itemName = itemNode.Attributes("ows_NameOrTitle").Value
                                                    itemTitle = itemName
                                                ElseIf itemNode.HasAttribute("ows_Title") Then
                                                    itemName = itemNode.Attributes("ows_Title").Value
                                                    itemTitle = itemName
                                                ElseIf itemNode.HasAttribute("ows_Threading") Then
                                                    itemName = itemNode.Attributes("ows_Threading").Value
                                                ElseIf itemNode.HasAttribute("ows_ThreadingNoIndent") Then
                                                    itemName = itemNode.Attributes("ows_ThreadingNoIndent").Value
                                                ElseIf itemNode.HasAttribute("ows_Author") Then
                                                    itemName = itemNode.Attributes("ows_Author").Value
                                                    itemName = itemName.Substring(itemName.IndexOf("#"c) + 1)
                                                ElseIf itemNode.HasAttribute("ows_URLwMenu") Then
                                                    itemName = itemNode.Attributes("ows_URLwMenu").Value
                                                    itemName = itemName.Substring(itemName.IndexOf(","c) + 1)
                                                End If
                                            End If
                                            ' Title falls back to the name. A missing FileRef is
                                            ' made up: a root of "/sites/x/Lists/Tasks" with id
                                            ' "42" gives "/sites/x/Lists/Tasks/42_.000".
                                            If String.IsNullOrEmpty(itemTitle) Then itemTitle = itemName
                                            If String.IsNullOrEmpty(fileRef) Then fileRef = listRootUrl & "/" & itemId & "_.000"

                                            ' A folder with neither name nor title is logged and
                                            ' dropped without adding to skippedCount, so it does
                                            ' not lower the reported batch size.
                                            If isFolder AndAlso String.IsNullOrEmpty(itemName) AndAlso String.IsNullOrEmpty(itemTitle) Then
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemCollector", "CollectListItemCompleted", "Nameless folder found", fileRef, folderUrl)
                                                Continue For
                                            End If

                                            Dim itemResult As New ListItemRequestResult(itemName, itemTitle, fileRef, itemId, isFolder)
                                            itemResult.ListType = listType
                                            itemResult.BaseType = baseType
                                            itemResult.ListUrl = listUrl
                                            ' The batch size subtracts only the rows skipped so
                                            ' far on this page; with ItemCount 100 and 3 earlier
                                            ' skips it reports 97.
                                            itemResult.BatchItemCount = itemCount - skippedCount
                                            itemResult.HasMoreItems = hasMoreItems
                                            itemResult.ListItemNode = itemNode

                                            ' In folder-only mode, non-folders go to OnIgnore
                                            ' instead of OnCollect. Cancel is checked here because
                                            ' Continue For bypasses the check at the end of the
                                            ' loop.
                                            If collectRequest.CollectFolderOnly AndAlso Not isFolder Then
                                                collectRequest.OnIgnore(itemResult)
                                                If requestManager.CancelRequested Then
                                                    hasMoreItems = False
                                                    Exit For
                                                End If
                                                Continue For
                                            End If

                                            ' Only ParsedXml and DataRow deliver parsed rows; any
                                            ' other result type delivers nothing for the row.
                                            If collectRequest.CollectResultType = RequestResultType.ParsedXml Then
                                                collectRequest.OnCollect(itemResult)
                                            ElseIf collectRequest.CollectResultType = RequestResultType.DataRow Then
                                                Try
                                                    ' itemTable is reused and holds one row at a time:
                                                    ' the row added for the previous item is removed
                                                    ' first, so the MetadataSet on each result shows
                                                    ' only that item's row.
                                                    If itemTable.Rows.Count = 1 Then
                                                        itemTable.Rows.RemoveAt(0)
                                                    Else
                                                        itemTable.Rows.Clear()
                                                    End If
                                                    itemRow = itemTable.NewRow()
                                                    For Each fieldNode As XmlElement In viewFieldsList
                                                        ' The row attribute name is "ows_" plus the trimmed
                                                        ' field name, HTML-decoded, so an encoded character
                                                        ' in the Name attribute is matched in its plain
                                                        ' form.
                                                        Dim attributeName As String = HttpUtility.HtmlDecode("ows_" & fieldNode.Attributes("Name").Value.Trim())
                                                        Try
                                                            If itemNode.HasAttribute(attributeName) Then
                                                                Dim fieldName As String = fieldNode.Attributes("Name").Value
                                                                Dim fieldType As String = CStr(fieldTypes(fieldName))
                                                                If fieldType = "DateTime" OrElse fieldType = "Computed" OrElse fieldType = "Calculated" OrElse fieldType = "Lookup" OrElse fieldType = "User" Then
                                                                    Dim fieldValue As String = itemNode.Attributes(attributeName).Value
                                                                    ' For these types, the text after the first ";#" is
                                                                    ' stored, so "1;#Jane" is stored as "Jane"; values
                                                                    ' without the marker are stored as they are.
                                                                    If fieldValue.IndexOf(";#") >= 0 Then
                                                                        fieldValue = fieldValue.Substring(fieldValue.IndexOf(";#") + 2)
                                                                        itemRow(fieldName) = fieldValue
                                                                    Else
                                                                        itemRow(fieldName) = fieldValue
                                                                    End If
                                                                    If fieldType = "DateTime" Then
                                                                        ' Dates are parsed from the stripped text by
                                                                        ' SPUtility.GetDateObject and stored as text in the
                                                                        ' date format of the list's locale.
                                                                        Dim dateValue As DateTime = SPUtility.GetDateObject(fieldValue)
                                                                        Dim culture As New CultureInfo(localeId, False)
                                                                        itemRow(fieldName) = dateValue.ToString(culture.DateTimeFormat)
                                                                    End If
                                                                Else
                                                                    itemRow(fieldName) = itemNode.Attributes(attributeName).Value
                                                                End If
                                                            Else
                                                                ' A missing attribute still sets its column to an
                                                                ' empty string, so every view-field column is
                                                                ' filled.
                                                                itemRow(fieldNode.Attributes("Name").Value) = ""
                                                            End If
                                                        Catch ex As Exception
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem - view fields loop", ex.Message)
                                                        End Try
                                                    Next
                                                Catch ex As Exception
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem - working with view fields", ex.Message)
                                                Finally
                                                    itemTable.Rows.Add(itemRow)
                                                    itemResult.MetadataSet = metadataSet
                                                    collectRequest.OnCollect(itemResult)
                                                End Try
                                            End If
                                        Else
                                            skippedCount = skippedCount + 1
                                        End If

                                        ' A cancel request stops both this page and any further
                                        ' paging; the Finally below then ends with EndByCancel.
                                        If requestManager.CancelRequested Then
                                            hasMoreItems = False
                                            Exit For
                                        End If
                                    Next
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItem - parsing xml results", ex.Message)
                            Finally
                                ' Suspend is checked first, so it wins over a pending next page.
                                ' It ends with EndBySuspend but keeps the query options and
                                ' service objects.
                                If requestManager.SuspendRequested Then
                                    isCollecting = False
                                    collectRequest.OnEndCollect(ListItemCollectState.EndBySuspend)
                                    collectCompleted.Set()
                                ElseIf hasMoreItems Then
                                    ' Sets up the next page: requestSequence is reset, the old
                                    ' result is cleared and the start time restarted before
                                    ' SendCollectListItemRequest sends the request built from the
                                    ' new queryOptionsNode.
                                    requestSequence = 0
                                    resultXmlDoc.RemoveAll()
                                    requestStartTime = DateTime.Now
                                    SendCollectListItemRequest()
                                Else
                                    ' The final page releases the Lists service and XML state,
                                    ' then reports cancel or normal completion before signalling.
                                    If listsService IsNot Nothing Then
                                        listsService.Dispose()
                                        listsService = Nothing
                                    End If
                                    queryXmlDoc = Nothing
                                    resultXmlDoc = Nothing
                                    viewFieldsXmlDoc = Nothing
                                    queryOptionsNode = Nothing
                                    queryNode = Nothing
                                    viewFieldsNode = Nothing
                                    Dim elapsed As TimeSpan = DateTime.Now.Subtract(requestStartTime)
                                    isCollecting = False
                                    If requestManager.CancelRequested Then
                                        collectRequest.OnEndCollect(ListItemCollectState.EndByCancel)
                                    Else
                                        collectRequest.OnEndCollect(ListItemCollectState.EndByComplete)
                                    End If
                                    collectCompleted.Set()
                                End If
                            End Try
                        End If
                    End If
                Catch ex As Exception
                    ' Signals even when the failure was outside the inner handlers, so a waiting
                    ' caller is not left blocked; a failure in the OnEndCollect callback is only
                    ' logged.
                    Try
                        isCollecting = False
                        collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                        collectCompleted.Set()
                    Catch innerEx As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItemCompleted", "Result level parsing", "Leaving control to calling application", innerEx.Message)
                    End Try
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpRequestManager", "CollectListItemCompleted", "Result level parsing", ex.Message)
                End Try
            End Function

            ''' <summary>
            ''' Releases the three web service proxies, the XML references, the data tables and the
            ''' data set, then closes collectCompleted. Any failure is logged and disposedValue is
            ''' still set, so a second call does nothing.
            ''' </summary>
            Protected Overridable Sub Dispose(disposing As Boolean)
                If Not disposedValue Then
                    If disposing Then
                        Try
                            If listsService IsNot Nothing Then
                                listsService.Dispose()
                                listsService = Nothing
                            End If
                            If viewsService IsNot Nothing Then
                                viewsService.Dispose()
                                viewsService = Nothing
                            End If
                            If siteDataService IsNot Nothing Then
                                siteDataService.Dispose()
                                siteDataService = Nothing
                            End If
                            queryXmlDoc = Nothing
                            resultXmlDoc = Nothing
                            viewFieldsXmlDoc = Nothing
                            queryOptionsNode = Nothing
                            queryNode = Nothing
                            viewFieldsNode = Nothing
                            rowLimitNode = Nothing
                            collectViewFieldsNode = Nothing
                            itemRow = Nothing
                            fieldRow = Nothing
                            If itemTable IsNot Nothing Then
                                itemTable.Dispose()
                                itemTable = Nothing
                            End If
                            If fieldsTable IsNot Nothing Then
                                fieldsTable.Dispose()
                                fieldsTable = Nothing
                            End If
                            If metadataSet IsNot Nothing Then
                                metadataSet.Dispose()
                                metadataSet = Nothing
                            End If
                            collectCompleted.Close()
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemCollector", "Dispose(boolean)", ex.Message)
                        End Try
                    End If
                End If
                disposedValue = True
            End Sub

            ''' <summary>
            ''' Always disposes the managed resources and tells the runtime not to run a finalizer.
            ''' </summary>
            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

        End Class

        ''' <summary>
        ''' Stores the URL, list GUID, folders, items and field types of an earlier collection
        ''' together with the view-field XML used for it.
        ''' </summary>
        Private Class ListItemCollectorCache
            Friend CachedUrl As String = String.Empty
            Friend CachedListGuid As Guid = Guid.Empty
            Friend CachedFolders As New List(Of String)
            Friend CachedItems As New List(Of String)
            Friend CachedFieldTypes As Hashtable

            Private requestManager As HttpRequestManager
            Private collector As ListItemCollector
            Private cachedViewFieldsNode As XmlElement

            Friend Sub New(requestManager As HttpRequestManager)

                Me.requestManager = requestManager

            End Sub

            ''' <summary>
            ''' Returns True only when a URL is stored, a collector is held, the URL matches exactly
            ''' (case-sensitive), the list GUID matches, and the view-field XML matches ignoring
            ''' case. An exception, such as from a Nothing stored view-field node, is logged and
            ''' gives False.
            ''' </summary>
            Friend Function MatchCache(collectRequest As IListItemCollectRequest, viewFieldsNode As XmlElement)

                If Not String.IsNullOrWhiteSpace(CachedUrl) AndAlso collector IsNot Nothing Then
                    Try
                        If collectRequest.Url.Equals(CachedUrl) AndAlso Guid.Equals(collectRequest.ListGuid, CachedListGuid) AndAlso String.Equals(viewFieldsNode.OuterXml, cachedViewFieldsNode.OuterXml, StringComparison.InvariantCultureIgnoreCase) Then
                            Return True
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemCollectorCache", "IsMatch", ex.Message)
                    End Try
                End If

                Return False
            End Function

        End Class


    End Class

End Namespace
