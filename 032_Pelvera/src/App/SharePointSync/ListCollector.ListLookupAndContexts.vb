' Looks up webs, lists, list schemas, URL segments and version data through remote SOAP services,
' and tracks the item collectors that run long operations. Each lookup builds a fresh service
' proxy from a site URL. It sets the shared Credentials and lets _serviceContext add its
' authentication before the call, then disposes the proxy in a Finally block. LoadList keeps one
' cloned list element for thirty minutes, keyed by list GUID, in CachedElement, _cachedListId and
' _cachedAt. RegisterActiveContext, ActivateContext, ReleaseContext and DisposeAllContexts share
' _activeJobs, keyed by each collector's OperationId, with _activeContext as the current entry.
Imports System.Web.Services.Protocols
Imports System.Xml
Imports SiteManagement
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.SiteDataManagement
Imports Pelvera.SharePoint.Remoting.VersionManagement
Imports Pelvera.SharePoint.Remoting.WebManagement
Imports Pelvera.Windows.Application.Logging

Namespace App.SharePointSync
    Partial Public Class ListCollector

#Region "Member variables"

#End Region

#Region "Friend member methods"

        ''' <summary>
        ''' Returns the first child web of parentWeb whose title attribute matches webTitle,
        ''' ignoring case under the invariant culture, or Nothing when no node matches or the
        ''' collection is Nothing. Service failures are logged and rethrown as SharePointException.
        ''' </summary>
        Friend Function FindWeb(ByVal parentWeb As SharePointWeb, ByVal webTitle As String) As SharePointWeb
            Dim webCollection As XmlNode
            Dim objWebs As Webs = Nothing
            webCollection = Nothing
            Try
                ' The proxy URL, the credentials and the authentication all use parentWeb.SiteUrl,
                ' so the search covers only the webs that the service returns for that site.
                objWebs = New Webs()
                objWebs.Url = SharePointConnection.BuildServiceUrl(parentWeb.SiteUrl, SharePointConnection.ManagementType.Web)
                objWebs.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(objWebs, parentWeb.SiteUrl)
                webCollection = objWebs.GetWebCollection()
                If webCollection IsNot Nothing Then
                    Dim currentTitle = String.Empty
                    For Each node As System.Xml.XmlNode In webCollection
                        Try
                            ' A node that lacks the title attribute makes this access throw. The
                            ' inner handler logs that node's XML and the loop goes on to the next
                            ' node.
                            currentTitle = node.Attributes(SharePointDefinition.ResourceStrings.ebt()).Value
                            If String.Equals(currentTitle, webTitle, StringComparison.InvariantCultureIgnoreCase) Then
                                ' The new web takes the title as the server returned it, not
                                ' webTitle, so a search for "docs" can yield a web titled "Docs".
                                ' It also takes the value of the attribute named by
                                ' ResourceStrings.gmd and links back to parentWeb.
                                FindWeb = New SharePointWeb(currentTitle, node.Attributes(SharePointDefinition.ResourceStrings.gmd()).Value, parentWeb)
                                Return FindWeb
                            End If
                        Catch ex3 As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ilm(), ex3.Message, node.OuterXml)
                        End Try
                    Next
                End If
            Catch ex2 As SoapException
                ' Only failures outside the per-node handler reach this point, such as building
                ' the proxy, authenticating or GetWebCollection. The SOAP detail text and the site
                ' URL are logged before the exception is wrapped.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.iln(), ex2.Message, ex2.Detail.InnerText, parentWeb.SiteUrl)
                Throw New SharePointException(SharePointDefinition.ResourceStrings.ilo(), ex2)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.iln(), ex.Message, parentWeb.SiteUrl)
                Throw New SharePointException(SharePointDefinition.ResourceStrings.ilo(), ex)
            Finally
                ' This block runs even after the early Return inside the loop, so the proxy is
                ' disposed on every path.
                If objWebs IsNot Nothing Then
                    objWebs.Dispose()
                    objWebs = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Finds a list under parentWeb by title, ignoring case, and wraps the first matching node
        ''' in a ListDefinition. If no node matches, the function returns Nothing.
        ''' </summary>
        Friend Function FindList(ByVal parentWeb As SharePointWeb, ByVal listTitle As String) As ListDefinition
            Dim objLists As Lists = Nothing
            Try
                objLists = New Lists()
                objLists.Url = SharePointConnection.BuildServiceUrl(parentWeb.SiteUrl, SharePointConnection.ManagementType.List)
                objLists.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(objLists, parentWeb.SiteUrl)
                Dim listCollection As XmlNode = objLists.GetListCollection()
                Dim currentTitle = String.Empty
                ' GetListCollection is not checked for Nothing here. A Nothing result makes the
                ' For Each throw, and the general handler below wraps that failure.
                For Each node As System.Xml.XmlNode In listCollection
                    Try
                        currentTitle = node.Attributes(SharePointDefinition.ResourceStrings.ebt()).Value
                        If String.Equals(currentTitle, listTitle, StringComparison.InvariantCultureIgnoreCase) Then
                            ' The whole list node is handed to ListDefinition, so any attribute
                            ' the server sent is available to it. A node that is not an XmlElement
                            ' fails this cast and is logged and skipped.
                            FindList = New ListDefinition(CType(node, XmlElement), parentWeb)
                            Return FindList
                        End If
                    Catch ex2 As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ilk(), SharePointDefinition.ResourceStrings.edd(), ex2.Message)
                    End Try
                Next
            Catch oSEx As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ecy(), oSEx.Message, oSEx.Detail.InnerText)
                Throw New SharePointException(SharePointDefinition.ResourceStrings.ill(), oSEx)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ecy(), ex.Message)
                Throw New Exception(SharePointDefinition.ResourceStrings.ill(), ex)
            Finally
                If objLists IsNot Nothing Then
                    objLists.Dispose()
                    objLists = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Fetches the schema element of one list by GUID. It falls back to the resolved title when
        ''' that fetch yields nothing. It may add a web-relative URL attribute and child element,
        ''' and it caches a deep clone for thirty minutes. When retryAttemptMadeAfterGetListFailure
        ''' is True, each failed GetList is retried once after a ten-second pause.
        ''' </summary>
        Friend Function LoadList(ByVal spUrl As String, ByVal listGuid As Guid, ByVal resolvedTitle As String, Optional retryAttemptMadeAfterGetListFailure As Boolean = False) As XmlElement
            Dim objLists As Lists = Nothing
            Dim outerXml As String
            Dim listXml As XmlElement = Nothing
            Try
                ' The cached element is returned only for the same GUID and only when it is
                ' younger than thirty minutes. An element cached 29.5 minutes ago is returned as
                ' the same instance. At exactly 30 minutes, TotalMinutes is no longer below 30 and
                ' the list is fetched again.
                If Not CachedElement Is Nothing AndAlso _cachedListId.Equals(listGuid) Then
                    '30 minutes
                    Dim currentDateTime = DateTime.Now
                    Dim timeDifference = currentDateTime.Subtract(_cachedAt)
                    If timeDifference.TotalMinutes < 30 Then
                        Return CachedElement
                    End If
                End If
                objLists = New Lists()
                objLists.Url = SharePointConnection.BuildServiceUrl(spUrl, SharePointConnection.ManagementType.List)
                objLists.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(objLists, spUrl)
                Try
                    ' The GUID is sent as its string form. The two handlers below log the failure,
                    ' optionally retry once, and return straight away when still nothing was
                    ' obtained.
                    listXml = objLists.GetList(listGuid.ToString())
                Catch soapExp As SoapException
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(),
                                                        soapExp.Message, soapExp.Detail.InnerText,
                                                        resolvedTitle, listGuid.ToString(),
                                                        SharePointDefinition.ResourceStrings.iky())
                    ' The flag turns the retry on. A second failure inside this Catch is not
                    ' caught by this Try, so it reaches the outer SoapException or Exception
                    ' handler.
                    If retryAttemptMadeAfterGetListFailure Then
                        System.Threading.Thread.Sleep(10000)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(), SharePointDefinition.ResourceStrings.ikz())
                        listXml = objLists.GetList(listGuid.ToString())
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(), SharePointDefinition.ResourceStrings.ila())
                    End If
                    ' When no element was obtained, returning from inside this catch skips the
                    ' title fallback, the URL fix-up and the cache update at the end, though the
                    ' Finally block still disposes objLists.
                    If listXml Is Nothing Then
                        Return listXml
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(),
                                                        ex.Message, resolvedTitle, listGuid.ToString(),
                                                        SharePointDefinition.ResourceStrings.ilb())
                    ' The inner exception's message is logged as a separate entry, under its own
                    ' resource key, with the same title and GUID.
                    If ex.InnerException IsNot Nothing Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ilc(),
                                                        ex.InnerException.Message, resolvedTitle, listGuid.ToString(),
                                                        SharePointDefinition.ResourceStrings.ilb())
                    End If
                    If retryAttemptMadeAfterGetListFailure Then
                        System.Threading.Thread.Sleep(10000)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(), SharePointDefinition.ResourceStrings.ikz())
                        listXml = objLists.GetList(listGuid.ToString())
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(), SharePointDefinition.ResourceStrings.ila())
                    End If
                    If listXml Is Nothing Then
                        Return listXml
                    End If
                End Try
                ' The service is asked again, this time by resolvedTitle. A failure here is only
                ' logged, so listXml can still be Nothing afterward.
                If listXml Is Nothing Then
                    Try
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(), SharePointDefinition.ResourceStrings.ild(), resolvedTitle)
                        listXml = objLists.GetList(resolvedTitle)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(), SharePointDefinition.ResourceStrings.ile(), resolvedTitle)
                    Catch catchEx As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(),
                                                         catchEx.Message, resolvedTitle,
                                                         SharePointDefinition.ResourceStrings.ilf())
                    End Try
                End If
                ' If listXml is still Nothing at this point, this access throws. The outer general
                ' handler then logs it, and the method returns Nothing and clears the cache.
                outerXml = listXml.Attributes(SharePointDefinition.ResourceStrings.ªΘ()).Value
                If Not outerXml.StartsWith(SharePointDefinition.ResourceStrings.Ψ()) Then
                    ' When the attribute value does not begin with ResourceStrings.Ψ, the list is
                    ' fetched again by its own title. The reply's value of the same attribute is
                    ' then compared with the first value to derive a web-relative prefix.
                    Dim listTitle = listXml.Attributes(SharePointDefinition.ResourceStrings.ebt()).Value
                    Try
                        listXml = objLists.GetList(listTitle)
                    Catch listEx As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(),
                                                         listEx.Message, listTitle,
                                                         SharePointDefinition.ResourceStrings.ilg())
                        If retryAttemptMadeAfterGetListFailure Then
                            System.Threading.Thread.Sleep(10000)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(), SharePointDefinition.ResourceStrings.ilh())
                            listXml = objLists.GetList(listTitle)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(), SharePointDefinition.ResourceStrings.ili())
                        End If
                    End Try
                    ' After a failed re-fetch with no retry, listXml still holds the first
                    ' element. The value read here is then the same string, which ends with itself
                    ' and gives an empty prefix.
                    Dim list = listXml.Attributes(SharePointDefinition.ResourceStrings.ªΘ()).Value
                    If list.EndsWith(outerXml) Then
                        ' The prefix is the part before the last occurrence of the first value.
                        ' For example, if the new value has 12 characters and ends with the
                        ' 5-character first value, LastIndexOf gives 7 and Remove(7) keeps the
                        ' first 7 characters.
                        Dim webRelativeUrl = list.Remove(list.LastIndexOf(outerXml, StringComparison.InvariantCultureIgnoreCase))
                        ' An empty prefix becomes ResourceStrings.Ψ itself. A longer prefix that
                        ' ends with that string loses its last character, while a prefix equal to
                        ' it is kept.
                        If webRelativeUrl = String.Empty Then
                            webRelativeUrl = SharePointDefinition.ResourceStrings.Ψ()
                        ElseIf Not (webRelativeUrl = SharePointDefinition.ResourceStrings.Ψ()) And webRelativeUrl.EndsWith(SharePointDefinition.ResourceStrings.Ψ()) Then
                            webRelativeUrl = webRelativeUrl.Remove(webRelativeUrl.Length - 1)
                        End If
                        Dim doc As XmlDocument = listXml.OwnerDocument
                        ' The derived URL is added as an attribute only when the element has none.
                        ' A value already sent by the server is never overwritten.
                        If Not listXml.HasAttribute(SharePointDefinition.ResourceStrings.eda()) Then
                            Dim newAttr As XmlAttribute = doc.CreateAttribute(SharePointDefinition.ResourceStrings.eda())
                            newAttr.Value = webRelativeUrl
                            listXml.Attributes.Append(newAttr)
                        End If
                        ' In the same way, a child element holding the URL in a nested element is
                        ' appended only when no child of that name exists. Both additions change
                        ' the element that is then cached and returned.
                        If listXml(SharePointDefinition.ResourceStrings.hes()) Is Nothing Then
                            Dim newNode As XmlElement = doc.CreateElement(SharePointDefinition.ResourceStrings.hes())
                            Dim childNode As XmlElement = doc.CreateElement(SharePointDefinition.ResourceStrings.het())
                            childNode.InnerText = webRelativeUrl
                            newNode.AppendChild(childNode)
                            listXml.AppendChild(newNode)
                        End If
                    End If
                End If
            Catch ex As SoapException
                ' This catches SOAP faults from the retries inside the catch blocks above. With
                ' the flag set, it waits ten seconds before rethrowing. The throw skips the cache
                ' update below, so an earlier cached entry stays.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(), ex.Message, ex.Detail.InnerText, spUrl, listGuid)
                If retryAttemptMadeAfterGetListFailure Then
                    System.Threading.Thread.Sleep(10000)
                End If
                Throw New SharePointException(SharePointDefinition.ResourceStrings.ilj(), ex)
            Catch ex As Exception
                ' Other failures are logged and swallowed. Execution continues to the cache step
                ' with whatever listXml holds at that point, which may be Nothing or an element
                ' that was fetched but only partly processed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikx(), ex.Message, spUrl, listGuid)
                If retryAttemptMadeAfterGetListFailure Then
                    System.Threading.Thread.Sleep(10000)
                End If
            Finally
                If objLists IsNot Nothing Then
                    objLists.Dispose()
                    objLists = Nothing
                End If
            End Try
            ' On Nothing, all three cache fields are reset, so the next call for any GUID goes to
            ' the server.
            If Not listXml Is Nothing Then
                _cachedListId = listGuid
                ' A deep clone is stored, so later changes to the returned element do not alter
                ' the cache. A cache hit, however, hands out that stored clone directly.
                CachedElement = CType(listXml.CloneNode(True), XmlElement)
                _cachedAt = Date.Now
            Else
                _cachedListId = Guid.Empty
                CachedElement = Nothing
                _cachedAt = DateTime.MinValue
            End If
            Return listXml
        End Function

        ''' <summary>
        ''' Asks the site data service to split listRelativeUrl into URL parts. Only the
        ''' web-relative and service-relative parts are passed back, through the ByRef parameters,
        ''' and the result is True only when both came back non-Nothing.
        ''' </summary>
        Friend Function TryGetUrlSegments(ByVal spUrl As String, ByVal listRelativeUrl As String, ByRef webRelativeUrl As String, ByRef serviceRelativeUrl As String) As Boolean
            Dim listName As String
            Dim urlSegment As String
            Dim objSiteData As SiteData = Nothing
            TryGetUrlSegments = False
            Try
                objSiteData = New SiteData()
                objSiteData.Url = SharePointConnection.BuildServiceUrl(spUrl, SharePointConnection.ManagementType.SiteData)
                objSiteData.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(objSiteData, spUrl)
                objSiteData.GetURLSegments(listRelativeUrl, urlSegment, listName, webRelativeUrl, serviceRelativeUrl)
                ' The segment and list name outputs are received but not used. A call that
                ' succeeds but leaves either needed part as Nothing returns False.
                If (Not serviceRelativeUrl Is Nothing) AndAlso (Not webRelativeUrl Is Nothing) Then
                    TryGetUrlSegments = True
                End If
            Catch ex2 As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikv(), ex2.Message, ex2.Detail.InnerText,
                                  spUrl, listRelativeUrl, webRelativeUrl, serviceRelativeUrl)
                Throw New SharePointException(SharePointDefinition.ResourceStrings.ikw(), ex2)
            Catch ex As Exception
                ' Non-SOAP failures are logged, with the current values of both ByRef parameters,
                ' and the method returns False. SOAP faults are wrapped and thrown instead.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikv(), ex.Message, spUrl, listRelativeUrl, webRelativeUrl, serviceRelativeUrl)
            Finally
                If objSiteData IsNot Nothing Then
                    objSiteData.Dispose()
                    objSiteData = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns the versions element for the file at listRelativeUrl from the versions service.
        ''' SOAP faults are wrapped in SharePointException, and any other failure is logged and
        ''' gives Nothing.
        ''' </summary>
        Friend Function LoadVersions(ByVal spUrl As String, ByVal listRelativeUrl As String) As XmlElement
            Dim objVersions As Versions = Nothing
            Dim versionsXml As XmlElement = Nothing
            Try
                objVersions = New Versions()
                objVersions.Url = SharePointConnection.BuildServiceUrl(spUrl, SharePointConnection.ManagementType.Version)
                objVersions.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(objVersions, spUrl)
                versionsXml = objVersions.GetVersions(listRelativeUrl)
            Catch ex2 As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikt(), ex2.Message, ex2.Detail.InnerText, spUrl, listRelativeUrl)
                Throw New SharePointException(SharePointDefinition.ResourceStrings.iku(), ex2)
            Catch ex As Exception
                ' Because this failure is swallowed, a Nothing result means either that the
                ' service returned nothing or that a local error happened. Only the log tells the
                ' two apart.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikt(), ex.Message, spUrl, listRelativeUrl)
            Finally
                If objVersions IsNot Nothing Then
                    objVersions.Dispose()
                    objVersions = Nothing
                End If
            End Try
            Return versionsXml
        End Function

        ''' <summary>
        ''' Gets the version collection of one item of a list, passing the list GUID as a string and
        ''' the item ID converted with CStr. For example, an itemId of 42 is sent as "42".
        ''' </summary>
        Friend Function LoadVersionCollection(ByVal spUrl As String, ByVal listGuid As Guid, ByVal itemId As Integer, ByVal fileName As String) As XmlElement
            Dim objLists As Lists = Nothing
            Dim versionXml As XmlElement = Nothing
            Try
                objLists = New Lists()
                objLists.Url = SharePointConnection.BuildServiceUrl(spUrl, SharePointConnection.ManagementType.List)
                objLists.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(objLists, spUrl)
                versionXml = objLists.GetVersionCollection(listGuid.ToString(), CStr(itemId), fileName)
            Catch ex2 As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikq(), ex2.Message, ex2.Detail.InnerText, spUrl, listGuid, itemId, fileName)
                ' A SOAP fault always waits ten seconds before the wrapped exception is thrown,
                ' whatever any retry setting elsewhere. Each call that fails this way therefore
                ' blocks the thread for that time.
                System.Threading.Thread.Sleep(10000)
                Throw New SharePointException(SharePointDefinition.ResourceStrings.ikr(), ex2)
            Catch ex As Exception
                ' Non-SOAP failures use a different log key from SOAP faults and are not rethrown,
                ' so the method returns Nothing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.iks(), ex.Message, spUrl, listGuid, itemId, fileName)
            Finally
                If objLists IsNot Nothing Then
                    objLists.Dispose()
                    objLists = Nothing
                End If
            End Try
            Return versionXml
        End Function

        ''' <summary>
        ''' Asks the active context to cancel and the current loader to stop its search. Both calls
        ''' sit in one Try, so if Cancel throws, CancelSearch is skipped and only the error is
        ''' logged.
        ''' </summary>
        Friend Sub CloseSessions()
            Try
                If Not _activeContext Is Nothing Then
                    _activeContext.Cancel()
                End If
                If Not _currentLoader Is Nothing Then
                    _currentLoader.CancelSearch()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.eav(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Records _activeContext in _activeJobs under its OperationId and returns that ID, or
        ''' Guid.Empty when there is no active context or no dictionary. That ID is the key that
        ''' ActivateContext and ReleaseContext take later.
        ''' </summary>
        Friend Function RegisterActiveContext() As Guid
            RegisterActiveContext = Guid.Empty
            Try
                If Not _activeContext Is Nothing AndAlso Not _activeJobs Is Nothing Then
                    RegisterActiveContext = _activeContext.OperationId
                    ' Registering the same context twice is harmless. An ID already present keeps
                    ' its first entry, and the ID is still returned.
                    If Not _activeJobs.ContainsKey(_activeContext.OperationId) Then
                        _activeJobs.Add(_activeContext.OperationId, _activeContext)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikp(), ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Makes a previously registered collector the active one and calls its RetryAndWait. An
        ''' unknown ID only writes a log entry and leaves _activeContext unchanged.
        ''' </summary>
        Friend Sub ActivateContext(ByVal guidToRemember As Guid)
            Try
                If _activeJobs.ContainsKey(guidToRemember) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikn(),
                                                                  guidToRemember, SharePointDefinition.ResourceStrings.iko())
                    _activeContext = _activeJobs(guidToRemember)
                    ' _activeContext is reassigned before RetryAndWait runs. If that call throws,
                    ' the handler logs the error, but the collector stays the active one.
                    _activeContext.RetryAndWait()
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikn(),
                                                                  guidToRemember, SharePointDefinition.ResourceStrings.etj())
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikn(),
                                                                 guidToRemember, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Disposes the specific client context
        ''' </summary>
        ''' <param name="guidToBeRemoved"></param>
        ''' <remarks></remarks>
        Public Sub ReleaseContext(ByVal guidToBeRemoved As Guid)
            ' A Nothing _activeJobs makes ContainsKey throw, and the handler below logs that. An
            ' unknown ID is logged but is not treated as an error.
            Try
                If _activeJobs.ContainsKey(guidToBeRemoved) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikj(),
                                                                   SharePointDefinition.ResourceStrings.ikk(), guidToBeRemoved.ToString())
                    Dim objProxy As ListItemCollector = _activeJobs(guidToBeRemoved)
                    ' The entry is removed before Dispose, so the key is gone even if Dispose
                    ' throws. Only the dictionary entry is dropped, and _activeContext is left as
                    ' it is.
                    _activeJobs.Remove(guidToBeRemoved)
                    objProxy.Dispose()
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikm(),
                                                                guidToBeRemoved, SharePointDefinition.ResourceStrings.etj())
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikm(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Disposing all the client context
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub DisposeAllContexts()
            ' Disposes every registered collector and then empties the dictionary. A Nothing
            ' dictionary is skipped without a log entry.
            Try
                If Not _activeJobs Is Nothing Then
                    For Each tempProxy As ListItemCollector In _activeJobs.Values
                        ' Each Dispose has its own Try, so one collector that fails to dispose is
                        ' logged with its message and the loop goes on to the rest.
                        Try
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikj(),
                                                                      SharePointDefinition.ResourceStrings.ikk(), tempProxy.OperationId.ToString())
                            tempProxy.Dispose()
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikj(),
                                                                       SharePointDefinition.ResourceStrings.ikl(), ex.Message)
                        End Try
                    Next
                    ' The dictionary is cleared only after the loop. Removing entries while
                    ' enumerating Values would invalidate the enumerator.
                    _activeJobs.Clear()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.eei(), SharePointDefinition.ResourceStrings.ikj(), ex.Message)
            End Try
        End Sub

#End Region

    End Class

End Namespace
