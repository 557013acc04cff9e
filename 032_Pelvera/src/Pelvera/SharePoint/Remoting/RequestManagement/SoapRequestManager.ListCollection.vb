' Enumerates SharePoint sub-webs and lists through the Webs and Lists SOAP services and reports
' each returned XML node to the request through its OnCollect callback. Every method builds a
' service proxy, points it at the management URL derived from request.Url, sets Credentials,
' passes the proxy to _manager.AssociateCredentialConfiguration and then fetches the whole
' collection in one call. In GatherWebs and both GatherLists overloads a failure on one node is
' logged and that node skipped, while a failure of the call itself is logged and rethrown wrapped.
' GatherListsByQuery only logs. The two GatherLists overloads check _manager.CancelRequested
' before each node when parsing attributes, and every method disposes its proxy in Finally.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.IO

Imports System.Xml
Imports Pelvera.Windows.Application.Configuration
Imports Pelvera.Windows.Application.Logging

Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class SoapRequestManager

        ''' <summary>
        ''' Collects the subwebs present in the URL specified by the user
        ''' </summary>        
        Friend Sub GatherWebs(ByVal request As ICollectInventoryRequest)
            ' Declared outside the Try and set to Nothing so the Finally block can tell whether
            ' the proxy was ever created before disposing it.
            Dim webService As Pelvera.SharePoint.Remoting.WebManagement.Webs = Nothing
            Dim webNodes As XmlNode = Nothing

            Try
                webService = New Pelvera.SharePoint.Remoting.WebManagement.Webs
                webService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.Web)
                webService.Credentials = Credentials

                ' Called only after Url and Credentials are set, so it receives the proxy already
                ' pointed at the target web.
                _manager.AssociateCredentialConfiguration(webService, request.Url)
                webNodes = webService.GetWebCollection()
                ' For Each over an XmlNode walks its child nodes, so each web element under the
                ' returned root is handled once.
                If Not (webNodes Is Nothing) Then

                    For Each webNode As XmlNode In webNodes
                        Try
                            ' A missing Title or Url attribute makes .Value throw on Nothing; the
                            ' inner Catch logs the node's XML and the loop moves on to the next
                            ' web.
                            Dim result As New InventoryRequestResult(0, _
                                                                webNode.Attributes("Title").Value, _
                                                                webNode.Attributes("Url").Value, _
                                                                request.Url, _
                                                                0)

                            ' metadata is declared As Object, so WebID is resolved at run time; if
                            ' the returned object lacks it, the exception is caught below and this
                            ' web is not reported.
                            Dim metadata As Object = Me.GetWebMetadata(webNode.Attributes("Url").Value)
                            ' ID is filled in before OnCollect so the consumer never sees a result
                            ' without it.
                            result.ID = metadata.WebID.ToString
                            request.OnCollect(result)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                                "CollectWeb-InnerLoop", _
                                                ex.Message, _
                                                 webNode.OuterXml)
                        End Try
                    Next
                End If

            Catch soapEx As SoapException
                ' Caught before the general handler because SoapException is more specific; Detail
                ' can be Nothing, hence the guard before reading InnerText.
                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                            "SoapRequestManager", _
                            "CollectWeb", _
                            soapEx.Message, _
                            If(soapEx.Detail Is Nothing, String.Empty, soapEx.Detail.InnerText), _
                            request.Url)

                ' Reached only by failures outside the per-node Try, such as building the URL or
                ' the GetWebCollection call; the SOAP error is kept as the inner exception.
                Throw New RemotingException("CollectSubWebs failed", soapEx)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                            "SoapRequestManager", _
                            "CollectWeb", _
                            ex.Message, _
                            request.Url)

                Throw New RemotingException("CollectSubWebs failed", ex)

            Finally
                ' If an instance of the soap client has been created then dispose it   
                If Not (webService Is Nothing) Then
                    ' Runs on success and on rethrow alike, so the proxy is released even when
                    ' RemotingException propagates.
                    webService.Dispose()
                    webService = Nothing
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Has three modes. With collectExtended and a non-empty outputFilePath, the raw list XML
        ''' is written to that file and nothing is reported. With collectExtended alone, each list
        ''' node is reported whole as a ListRequestResultEx. Otherwise attributes are parsed into a
        ''' ListRequestResult.
        ''' </summary>
        Friend Sub GatherLists(ByVal request As IListCollectRequest, ByVal collectExtended As Boolean, Optional ByVal outputFilePath As String = "")
            '' Creating the list service reference and setting the URL propety
            Dim listService As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            ' These working variables live outside the loop and carry values from one list to the
            ' next, which is why the loop resets isDocumentLibrary and rootFolderUrl before
            ' recomputing them.
            Dim listCollection As XmlNode
            Dim baseType As Integer
            Dim defaultViewUrl As String
            Dim isDocumentLibrary, isHidden As Boolean

            Dim serverTemplate As Integer

            Try
                listService = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                listService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.List)
                listService.Credentials = Me.Credentials
                _manager.AssociateCredentialConfiguration(listService, request.Url)
                listCollection = listService.GetListCollection()

                Dim title, listId, rootFolderUrl, webUrl As String
                rootFolderUrl = String.Empty
                webUrl = String.Empty
                isDocumentLibrary = False
                defaultViewUrl = String.Empty

                If (collectExtended = True) Then
                    Dim xmlWriter As XmlTextWriter
                    If (Not String.IsNullOrEmpty(outputFilePath)) Then
                        xmlWriter = Nothing
                        ' The constructor creates or overwrites the file; a bad path throws here,
                        ' outside the inner Try, and ends up in the outer handler as "CollectLists
                        ' failed".
                        xmlWriter = New XmlTextWriter(outputFilePath, System.Text.Encoding.UTF8)
                        ' WriteContentTo writes the child nodes of the returned element, not the
                        ' enclosing element itself.
                        Try
                            ' Do proper formatting.
                            xmlWriter.Formatting = Formatting.Indented

                            ' Write the document.
                            listCollection.WriteContentTo(xmlWriter)

                            ' Flush the file
                            xmlWriter.Flush()
                        Finally
                            ' Close the file, also when writing fails.
                            xmlWriter.Close()
                        End Try
                    Else
                        ' Extended mode without a file: no cancellation check is made, and every
                        ' child node is handed over unparsed.
                        For Each listNode As System.Xml.XmlNode In listCollection
                            Try
                                ' Reading ServerTemplate means a node without that attribute, or
                                ' with a non-numeric value, throws and is logged rather than
                                ' reported.
                                serverTemplate = listNode.Attributes("ServerTemplate").Value
                                request.OnCollect(New ListRequestResultEx(listNode))
                            Catch ex As Exception
                                ' Unlike the other loops, this log entry does not include the
                                ' node's XML.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                      "CollectList-extended result", _
                                      "inner loop", _
                                      ex.Message)
                            End Try
                        Next
                    End If
                Else
                    ' Default mode: each list's attributes are parsed into a ListRequestResult.
                    For Each listNode As System.Xml.XmlNode In listCollection
                        Try
                            ' Checked at the top of every node; Exit For ends the enumeration
                            ' quietly, results already reported stay reported, and the method
                            ' returns without an exception.
                            If (_manager.CancelRequested) Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                    "CollectList", _
                                    "User canceled the list enumeration process")

                                Exit For
                            End If

                            ' Reset per node because the variable outlives the loop body, so a
                            ' previous document library would otherwise mark this list too.
                            isDocumentLibrary = False
                            ' Attribute strings are converted implicitly to Integer and Boolean; a
                            ' missing attribute throws on Nothing, a non-numeric value throws
                            ' InvalidCastException, and either is caught at the bottom of the loop
                            ' so the node is skipped.
                            serverTemplate = listNode.Attributes("ServerTemplate").Value
                            baseType = listNode.Attributes("BaseType").Value
                            isHidden = listNode.Attributes("Hidden").Value

                            title = listNode.Attributes("Title").Value
                            listId = listNode.Attributes("ID").Value
                            defaultViewUrl = listNode.Attributes("DefaultViewUrl").Value

                            ' WebFullUrl is used when the service returns it; otherwise the web
                            ' URL is derived from DefaultViewUrl below.
                            If Not listNode.Attributes("WebFullUrl") Is Nothing Then
                                webUrl = listNode.Attributes("WebFullUrl").Value
                            Else
                                ' Example: "/sites/a/Shared Documents/Forms/AllItems.aspx" gives
                                ' "/sites/a/Shared Documents/Forms", then "/sites/a/Shared
                                ' Documents" once the Forms folder is dropped. A DefaultViewUrl
                                ' with no "/" makes LastIndexOf return -1, Substring throws and
                                ' the list is skipped.
                                Dim folderPath As String = defaultViewUrl.Substring(0, defaultViewUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                ' EndsWith here is case-sensitive and matches any last segment
                                ' ending in "Forms", not only a folder named exactly Forms.
                                If (folderPath.EndsWith("Forms")) Then
                                    folderPath = folderPath.Substring(0, folderPath.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                End If

                                ' BaseType 1 lists sit directly under the web, so cutting at the
                                ' last "/" gives "/sites/a". Other lists are cut at "/Lists/":
                                ' "/sites/a/Lists/Tasks" also gives "/sites/a". A list path
                                ' without "/Lists/" throws and the list is skipped.
                                If (baseType = 1) Then
                                    webUrl = folderPath.Substring(0, folderPath.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                Else

                                    webUrl = folderPath.Substring(0, folderPath.LastIndexOf("/Lists/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                End If

                                ' A list in the root web, such as "/Lists/Tasks", leaves an empty
                                ' prefix, which is reported as "/".
                                If webUrl = String.Empty Then webUrl = "/"
                            End If

                            ' With CollectLibrariesOnly set, only BaseType 1 lists are reported
                            ' and all others are dropped without logging.
                            If (request.CollectLibrariesOnly) Then
                                If (baseType = 1) Then
                                    rootFolderUrl = String.Empty
                                    ' Same derivation as folderPath: the example above yields
                                    ' "/sites/a/Shared Documents". If it throws, rootFolderUrl
                                    ' stays empty and isDocumentLibrary stays False.
                                    Try
                                        ' Failures in this block are logged, as in the other branch,
                                        ' and the list is still reported.
                                        rootFolderUrl = defaultViewUrl.Substring(0, defaultViewUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                        If (rootFolderUrl.EndsWith("Forms")) Then
                                            rootFolderUrl = rootFolderUrl.Substring(0, rootFolderUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                        End If

                                        ' Only ServerTemplate 101 sets the flag; other BaseType 1
                                        ' lists are reported with isDocumentLibrary False.
                                        If (serverTemplate = 101) Then isDocumentLibrary = True
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                                                                           "SoapRequestManager", _
                                                                           "CollectList-soap", _
                                                                           "Inner loop libraries case ", _
                                                                           ex.Message, _
                                                                           listNode.OuterXml)
                                    End Try

                                    request.OnCollect(New ListRequestResult(title, listId, "", rootFolderUrl, webUrl, isDocumentLibrary, serverTemplate, baseType))
                                End If
                            Else
                                ' Unfiltered case: every list is reported, with the same root
                                ' folder rule as the libraries case.
                                rootFolderUrl = String.Empty
                                Try
                                    rootFolderUrl = defaultViewUrl.Substring(0, defaultViewUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                    If (rootFolderUrl.EndsWith("Forms")) Then rootFolderUrl = rootFolderUrl.Substring(0, rootFolderUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                    If (serverTemplate = 101) Then isDocumentLibrary = True
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                                                                       "SoapRequestManager", _
                                                                       "CollectList-soap", _
                                                                       "Inner loop else case ", _
                                                                       ex.Message, _
                                                                       listNode.OuterXml)
                                End Try

                                request.OnCollect(New ListRequestResult(title, listId, "", rootFolderUrl, webUrl, isDocumentLibrary, serverTemplate, baseType))
                            End If
                        Catch ex As Exception
                            ' Catches parsing failures from the attribute reads and the web URL
                            ' derivation; the node's XML is logged and the loop continues with the
                            ' next list.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                                "SoapRequestManager", _
                                "CollectList", _
                                "Inner loop", _
                                ex.Message, _
                                listNode.OuterXml)
                        End Try
                    Next
                End If
            Catch soapEx As SoapException
                ' Unlike GatherWebs, the request URL is not included in this log entry.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                        "CollectList", _
                                        soapEx.Message, _
                                        If(soapEx.Detail Is Nothing, String.Empty, soapEx.Detail.InnerText))

                Throw New RemotingException("CollectLists failed", soapEx)

            Catch ex As Exception
                ' Any non-SOAP failure, including a file write error in extended mode, is rethrown
                ' as a plain Exception, so callers catching only RemotingException will not catch
                ' it.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                        "CollectList", _
                                        ex.Message)
                Throw New Exception("CollectLists failed", ex)

            Finally
                ' Disposes the proxy whether the method returned, was canceled or threw.
                If Not listService Is Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Overload that reports InventoryRequestResult items with absolute URLs built from web.Url
        ''' and an item count; library filtering comes from the librariesOnly argument instead of a
        ''' property on the request. The file and extended modes behave as in the other overload.
        ''' </summary>
        Friend Sub GatherLists(ByVal request As ICollectInventoryRequest, ByVal collectExtended As Boolean, ByVal web As SPWeb, ByVal librariesOnly As Boolean, Optional ByVal outputFilePath As String = "")
            '' Creating the list service reference and setting the URL propety
            Dim listService As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim listCollection As XmlNode
            ' itemCount is read from the ItemCount attribute only in this overload.
            Dim baseType, itemCount As Integer
            Dim defaultViewUrl As String
            Dim isDocumentLibrary, isHidden As Boolean

            Dim serverTemplate As Integer

            Try
                listService = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                listService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.List)
                listService.Credentials = Me.Credentials
                _manager.AssociateCredentialConfiguration(listService, request.Url)
                listCollection = listService.GetListCollection()

                Dim listId, rootFolderUrl, title, webUrl As String
                rootFolderUrl = String.Empty
                webUrl = String.Empty
                isDocumentLibrary = False
                defaultViewUrl = String.Empty

                If (collectExtended = True) Then
                    Dim xmlWriter As XmlTextWriter
                    If (Not String.IsNullOrEmpty(outputFilePath)) Then
                        xmlWriter = Nothing
                        xmlWriter = New XmlTextWriter(outputFilePath, System.Text.Encoding.UTF8)
                        Try
                            ' Do proper formatting.
                            xmlWriter.Formatting = Formatting.Indented

                            ' Write the document.
                            listCollection.WriteContentTo(xmlWriter)

                            ' Flush the file
                            xmlWriter.Flush()
                        Finally
                            ' Close the file, also when writing fails.
                            xmlWriter.Close()
                        End Try

                    Else
                        For Each listNode As System.Xml.XmlNode In listCollection
                            Try
                                serverTemplate = listNode.Attributes("ServerTemplate").Value
                                ' In this overload the extended non-file mode reports an
                                ' InventoryRequestResult built from three empty strings for each
                                ' node; nothing from the node reaches the consumer.
                                request.OnCollect(New InventoryRequestResult("", "", ""))
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                      "CollectList-extended result", _
                                      "inner loop", _
                                      ex.Message)
                            End Try
                        Next
                    End If
                Else
                    For Each listNode As System.Xml.XmlNode In listCollection
                        Try
                            ' Same cancellation rule as the other overload: already reported lists
                            ' stand and the method returns normally.
                            If (_manager.CancelRequested) Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                    "CollectList", _
                                    "User canceled the list enumeration process")

                                Exit For
                            End If

                            ' isDocumentLibrary is not reset here, so once a 101 list sets it, it
                            ' stays True for later nodes.
                            serverTemplate = listNode.Attributes("ServerTemplate").Value
                            baseType = listNode.Attributes("BaseType").Value
                            isHidden = listNode.Attributes("Hidden").Value
                            ' A missing or non-numeric ItemCount throws, and the list is skipped
                            ' by the outer Catch of the loop.
                            itemCount = listNode.Attributes("ItemCount").Value


                            title = listNode.Attributes("Title").Value
                            listId = listNode.Attributes("ID").Value
                            defaultViewUrl = listNode.Attributes("DefaultViewUrl").Value

                            ' Same web URL derivation as the other overload, including the "/"
                            ' fallback for a root web.
                            If Not listNode.Attributes("WebFullUrl") Is Nothing Then
                                webUrl = listNode.Attributes("WebFullUrl").Value
                            Else
                                Dim folderPath As String = defaultViewUrl.Substring(0, defaultViewUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                If (folderPath.EndsWith("Forms")) Then
                                    folderPath = folderPath.Substring(0, folderPath.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                End If

                                If (baseType = 1) Then
                                    webUrl = folderPath.Substring(0, folderPath.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                Else

                                    webUrl = folderPath.Substring(0, folderPath.LastIndexOf("/Lists/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                End If

                                If webUrl = String.Empty Then webUrl = "/"
                            End If

                            ' Reset per node; if the derivation below throws, the list is still
                            ' reported, with a URL that holds only the site's authority.
                            rootFolderUrl = String.Empty
                            Try
                                rootFolderUrl = defaultViewUrl.Substring(0, defaultViewUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                                If (rootFolderUrl.EndsWith("Forms")) Then rootFolderUrl = rootFolderUrl.Substring(0, rootFolderUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()

                                If (serverTemplate = 101) Then isDocumentLibrary = True
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                                                                   "SoapRequestManager", _
                                                                   "CollectList-soap", _
                                                                   "Inner loop else case ", _
                                                                   ex.Message, _
                                                                   listNode.OuterXml)
                            End Try

                            Dim siteUri As Uri = New Uri(web.Url)
                            Dim listUrl As String = siteUri.GetLeftPart(UriPartial.Authority) + rootFolderUrl
                            ' The result is typed as a List, with web.Url as its parent and the
                            ' item count read above.
                            Dim listResult As InventoryRequestResult = New InventoryRequestResult(WebManagement.InventoryRequestResultType.List, title, listUrl, web.Url, itemCount)
                            listResult.ID = listId
                            listResult.ListType = serverTemplate
                            listResult.BaseType = baseType

                            ' The filter is applied after the result is built, so non-library
                            ' lists still pass through all the parsing steps before being dropped.
                            If librariesOnly Then
                                If listResult.BaseType = 1 Then request.OnCollect(listResult)
                            Else
                                request.OnCollect(listResult)
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                                "SoapRequestManager", _
                                "CollectList", _
                                "Inner loop", _
                                ex.Message, _
                                listNode.OuterXml)
                        End Try
                    Next
                End If
            Catch soapEx As SoapException
                ' Same handling as the other overload: the SOAP detail is logged when present,
                ' then the exception is wrapped in RemotingException.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                        "CollectList", _
                                        soapEx.Message, _
                                        If(soapEx.Detail Is Nothing, String.Empty, soapEx.Detail.InnerText))

                Throw New RemotingException("CollectLists failed", soapEx)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                        "CollectList", _
                                        ex.Message)
                Throw New Exception("CollectLists failed", ex)

            Finally
                If Not listService Is Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Reports list nodes picked out by the XPath in request.Query. Errors are only logged, so
        ''' a caller gets a normal return with no results, or partial results, when the call or the
        ''' query fails.
        ''' </summary>
        Friend Sub GatherListsByQuery(ByVal request As IListCollectQueryRequest)
            Dim listService As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim listNodes As XmlNodeList

            Try
                listService = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                listService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.List)
                listService.Credentials = Me.Credentials
                _manager.AssociateCredentialConfiguration(listService, request.Url)

                ' The "sp" prefix is bound to the SharePoint SOAP namespace; queries must use it,
                ' as in "//sp:List[@BaseType='1']", because unprefixed names in XPath match only
                ' elements in no namespace.
                Dim namespaceManager As New XmlNamespaceManager(New NameTable())
                namespaceManager.AddNamespace("sp", "http://schemas.microsoft.com/sharepoint/soap/")

                ' The query runs against the node returned by GetListCollection, so relative paths
                ' start from that element. An invalid XPath throws, and the error is logged by the
                ' general Catch.
                listNodes = listService.GetListCollection().SelectNodes(request.Query, namespaceManager)

                ' Covers both a Nothing result and an empty match; Exit Sub still runs Finally, so
                ' the proxy is disposed.
                If listNodes Is Nothing OrElse listNodes.Count <= 0 Then
                    Exit Sub
                End If

                ' There is no per-node Try or cancellation check here, so an exception on one node
                ' ends the loop for all remaining nodes and is only logged.
                For Each listNode As Object In listNodes
                    request.OnCollect(New ListRequestResultEx(listNode))
                Next
            Catch soapEx As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                        "CollectListByCondition", _
                                        soapEx.Message, _
                                        If(soapEx.Detail Is Nothing, String.Empty, soapEx.Detail.InnerText))
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                        "CollectListByCondition", _
                                        ex.Message)
            Finally
                ' Disposal runs on every path, including the early Exit Sub and the logged
                ' failures.
                If Not listService Is Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
            End Try
        End Sub

    End Class

End Namespace
