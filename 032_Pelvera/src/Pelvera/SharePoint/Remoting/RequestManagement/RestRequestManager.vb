' Sends HTTP requests to SharePoint using a shared HttpRequestManager, which supplies credentials,
' cookies, the form digest, the authentication type, CSOM and SOAP helpers and a cancel flag.
' Uploads go either through CookedWebClient, as an asynchronous or synchronous byte upload, or as
' a streamed POST that a HEAD request authenticates first. Geolocation lookups get a Bing Maps key
' through CSOM, call the GeoLocation management URL and turn the namespaced XML reply into "POINT
' (lng lat)" text or an address. Search goes from OnCollect through CollectSearchResult and
' SendRestRequestManager to ProcessRestResultResults, which raises one result per row on the
' ISearchCollectRequest given to the three-argument constructor. GetRelatedItemURL resolves lookup
' values through a web cache that GetAllWebUrl fills once by recursion, and leaves
' semicolon-joined names for the WebName, ListName and ItemName properties.
Imports System.Net
Imports System.Threading
Imports System.Text
Imports System.Net.HttpWebRequest
Imports System.Net.HttpWebResponse
Imports System.ComponentModel
Imports System.IO
Imports System.Web
Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports Microsoft.SharePoint.Client
Imports System.Xml.XPath
Imports Pelvera.SharePoint.Remoting.Search

Imports System.Net.HttpUtility
Imports System.Security.Principal

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Public Class RestRequestManager
#Region "Member Variables"
        ''' <summary>
        ''' Every request path reads its credentials, cookie container, digest and cancel flag from
        ''' this shared manager, so its state must be set up before any method here is called.
        ''' </summary>
        Private _requestManager As HttpRequestManager

        Private _getResultEvent As AutoResetEvent
        ''' <summary>
        ''' Set only by the three-argument constructor. OnCollect sends this request's query, and
        ''' ProcessRestResultResults reports each row to it. With the one-argument constructor it
        ''' stays Nothing, and OnCollect then only logs the resulting exception.
        ''' </summary>
        Private _restSearchRequestManager As ISearchCollectRequest
        ''' <summary>
        ''' Holds the total row count from the latest search reply and is copied to each result's
        ''' ItemCount. It starts at 1, and a failed parse in ProcessRestResultResults sets it to 0.
        ''' </summary>
        Private currentItemCount As Long = 1
        ''' <summary>
        ''' Maps web URL to web Id. GetAllWebUrl fills it and GetRelatedItemURL searches it by
        ''' value. It lives as long as this instance, so later lookups reuse the first crawl.
        ''' </summary>
        Private _webCollection As New Dictionary(Of String, String)
        ''' <summary>
        ''' Together with an empty cache, this decides whether GetRelatedItemURL starts a crawl. It
        ''' becomes True once some GetAllWebUrl call finishes without an exception.
        ''' </summary>
        Private isAllTopsitesCollected As Boolean = False
        ''' <summary>
        ''' These four fields build up one ";"-prefixed entry per resolved lookup. Each
        ''' GetRelatedItemURL call clears them first, and the read-only properties below expose
        ''' them.
        ''' </summary>
        Private _webName As String
        Private _webUrl As String
        Private _listName As String
        Private _itemName As String
#End Region

        ''' <summary>
        ''' Used for the upload, geolocation and lookup paths. The search fields stay Nothing, so
        ''' OnCollect must not be used on an instance built this way.
        ''' </summary>
        Friend Sub New(ByVal requestManager As HttpRequestManager)
            Me._requestManager = requestManager
        End Sub

        ''' <summary>
        ''' Stores the search request that OnCollect will send and that later receives each parsed
        ''' row.
        ''' </summary>
        Friend Sub New(requestManager As HttpRequestManager, sender As ISearchCollectRequest, Optional iscloud As Boolean = False)
            Me._requestManager = requestManager
            _restSearchRequestManager = sender
            _getResultEvent = New AutoResetEvent(False)
        End Sub

        ''' <summary>
        ''' Starts an upload and returns at once; the result reaches the caller only through
        ''' request.OnUploadedCompleted. An exception thrown before UploadDataAsync is caught and
        ''' not reported, and in that case the handler is never attached.
        ''' </summary>
        Public Sub UploadFile(request As IUploadRequest, requestUrl As String, webUrl As String, ByVal fileData As Byte())
            Dim dataToUpload As Byte() = fileData
            Try
                Dim client As New CookedWebClient
                Dim requestMenthod As String = String.Empty
                client.Credentials = _requestManager.Credentials
                client.Cookies = _requestManager.CookieContainer
                If String.IsNullOrEmpty(_requestManager.XRequestDigest) OrElse _requestManager.IsRequestDigestExpired = True Then
                    _requestManager.GetFormDigest(webUrl.TrimEnd("/"))
                End If
                requestMenthod = _requestManager.XRequestDigest
                client.Headers("X-RequestDigest") = requestMenthod
                ' The handler is attached before the upload starts so that a fast completion
                ' cannot be missed.
                AddHandler client.UploadDataCompleted, AddressOf request.OnUploadedCompleted
                ' The client is not disposed here because the asynchronous upload is still using
                ' it after this method returns.
                client.UploadDataAsync(New System.Uri(requestUrl), dataToUpload)
            Catch ex As Exception
            Finally
                If dataToUpload IsNot Nothing Then
                    dataToUpload = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Uploads synchronously and returns String.Empty on success. Every failure path returns a
        ''' non-empty value, so callers test only for empty. The client is disposed in the outer
        ''' Finally on every path.
        ''' </summary>
        Public Function UploadFile(requestUrl As String, webUrl As String, ByVal fileData As Byte()) As String
            Dim client As CookedWebClient = New CookedWebClient()
            Dim requestMenthod As String = String.Empty
            Dim response As HttpWebResponse
            Dim responseStream As Stream
            Dim reader As StreamReader
            Dim data As String
            Dim responseUri As String
            Dim errorMessage As String = String.Empty
            Try
                Try
                    client.Credentials = _requestManager.Credentials
                    client.Cookies = _requestManager.CookieContainer
                    If String.IsNullOrEmpty(_requestManager.XRequestDigest) OrElse _requestManager.IsRequestDigestExpired = True Then
                        _requestManager.GetFormDigest(webUrl.TrimEnd("/"))
                    End If
                    requestMenthod = _requestManager.XRequestDigest
                    client.Headers("X-RequestDigest") = requestMenthod
                    client.UploadData(New Uri(requestUrl), fileData)
                    Return String.Empty
                Catch webEx As WebException
                    ' SharePoint returns OData XML errors. The code tries to take the text of the
                    ' first m:message element, and if the body is not that XML it keeps the raw
                    ' body text.
                    If webEx.Response IsNot Nothing Then
                        response = CType(webEx.Response, HttpWebResponse)
                        responseUri = response.ResponseUri.AbsolutePath
                        responseStream = CType(response.GetResponseStream(), System.IO.Stream)
                        reader = New System.IO.StreamReader(responseStream)
                        data = reader.ReadToEnd()
                        Try
                            Dim doc As New XmlDocument()
                            doc.XmlResolver = Nothing
                            doc.LoadXml(data)
                            Dim nsManager As New XmlNamespaceManager(doc.NameTable)
                            ' The "m" prefix is registered only when the root declares xmlns:m.
                            ' Otherwise the XPath with "m:" throws, and the catch below falls back
                            ' to the raw body.
                            If doc.DocumentElement.Attributes("xmlns:m") IsNot Nothing Then
                                nsManager.AddNamespace("m", doc.DocumentElement.Attributes("xmlns:m").Value)
                            End If
                            Dim text As String = doc.DocumentElement.SelectSingleNode(".//m:message", nsManager).InnerText
                            errorMessage = text
                        Catch parseEx As Exception
                            errorMessage = data
                        End Try
                    End If
                    Return False
                Catch ex As Exception
                    errorMessage = ex.Message
                    Return False
                End Try
            Finally
                If client IsNot Nothing Then
                    client.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Streams content to requestUrl in two requests. A HEAD to webUrl first completes the
        ''' authentication handshake and fills the cookie container. A POST with write buffering
        ''' turned off then sends the bytes. The method returns True, or throws an Exception that
        ''' carries the best error text it found; it never returns False.
        ''' </summary>
        Public Function UploadChunkedFile(orequestUrl As String, owebUrl As String, ByVal content As Stream) As Boolean
            Dim requestStream As Stream
            Dim requestUrl As String = orequestUrl
            Dim webUrl As String = owebUrl
            Dim isSuccess As Boolean = True
            Dim errorMessage As String = String.Empty
            Dim responseStream As Stream = Nothing
            Dim reader As StreamReader = Nothing
            Dim request As System.Net.HttpWebRequest = Nothing
            Dim response As System.Net.HttpWebResponse = Nothing
            Dim bytesRead As Integer = 0
            Dim requestMenthod As String = String.Empty

            Try

                ' The cache is keyed by webUrl with the scheme matching AuthenticationType, and
                ' the POST reuses the same cache. CredentialCache matches by URI prefix, so
                ' requestUrl must lie under webUrl for the entry to apply.
                Dim credCache As CredentialCache = New CredentialCache()
                If Me._requestManager.AuthenticationType = WindowsAuthenticationType.Basic Then
                    credCache.Add(New Uri(webUrl), "Basic", Me._requestManager.Credentials)
                    request = DirectCast(System.Net.WebRequest.Create(webUrl), System.Net.HttpWebRequest)
                    request.Credentials = credCache
                    request.PreAuthenticate = True
                ElseIf Me._requestManager.AuthenticationType = WindowsAuthenticationType.Ntlm Then
                    credCache.Add(New Uri(webUrl), "NTLM", Me._requestManager.Credentials)
                    request = DirectCast(System.Net.WebRequest.Create(webUrl), System.Net.HttpWebRequest)
                    request.Credentials = credCache
                    request.PreAuthenticate = False
                    ' Allowing authenticated connection sharing keeps the connection that
                    ' completed the NTLM or Negotiate handshake reusable, so the POST can ride on
                    ' it.
                    request.UnsafeAuthenticatedConnectionSharing = True
                ElseIf Me._requestManager.AuthenticationType = WindowsAuthenticationType.Negotiate Then
                    credCache.Add(New Uri(webUrl), "Negotiate", Me._requestManager.Credentials)
                    request = DirectCast(System.Net.WebRequest.Create(webUrl), System.Net.HttpWebRequest)
                    request.Credentials = credCache
                    request.UnsafeAuthenticatedConnectionSharing = True
                Else
                    request = DirectCast(System.Net.WebRequest.Create(webUrl), System.Net.HttpWebRequest)
                    request.Credentials = Me._requestManager.Credentials
                End If
                request.CookieContainer = Me._requestManager.CookieContainer
                request.UserAgent = "DocKIT"
                ' The HEAD uses a 30-minute timeout (1800000 ms). Its response is closed at once
                ' because only the authentication and cookie side effects matter.
                request.Method = "HEAD"
                request.Timeout = 1800000
                response = DirectCast(request.GetResponse(), System.Net.HttpWebResponse)
                response.Close()
                ' A new request object is needed for the POST, and the auth settings are applied
                ' again for the same schemes.
                request = DirectCast(System.Net.WebRequest.Create(requestUrl), HttpWebRequest)
                If Me._requestManager.AuthenticationType = WindowsAuthenticationType.Basic Then
                    request.Credentials = credCache
                    request.PreAuthenticate = True
                ElseIf Me._requestManager.AuthenticationType = WindowsAuthenticationType.Ntlm Then
                    request.Credentials = credCache
                    request.UnsafeAuthenticatedConnectionSharing = True
                ElseIf Me._requestManager.AuthenticationType = WindowsAuthenticationType.Negotiate Then
                    request.Credentials = credCache
                    request.PreAuthenticate = True
                    request.UnsafeAuthenticatedConnectionSharing = True
                Else
                    request.Credentials = Me._requestManager.Credentials
                End If
                request.UserAgent = "DocKIT"
                request.Method = "POST"
                ' With buffering off, ContentLength must be set before GetRequestStream is called,
                ' which is why the length is assigned first inside the Using block.
                request.AllowWriteStreamBuffering = False
                request.Timeout = 1800000
                request.CookieContainer = Me._requestManager.CookieContainer
                request.ContentType = "application/xml"
                ' The digest is refreshed from the trimmed web URL under the same rule as the
                ' other uploads.
                If String.IsNullOrEmpty(_requestManager.XRequestDigest) OrElse _requestManager.IsRequestDigestExpired = True Then
                    _requestManager.GetFormDigest(webUrl.TrimEnd("/"))
                End If
                requestMenthod = _requestManager.XRequestDigest
                request.Headers("X-RequestDigest") = requestMenthod
                ' The Using block disposes the caller's stream once it has been sent, so the
                ' caller must not use it again. Because Length and Position are read, the stream
                ' must be seekable.
                Using s As Stream = content
                    request.ContentLength = s.Length
                    requestStream = request.GetRequestStream()

                    If s IsNot Nothing Then
                        ' Rewinding makes the upload start at byte 0 even if the caller has
                        ' already read from the stream.
                        s.Position = 0
                        ' Bytes are copied in 2048-byte blocks; for example, a 5000-byte stream is
                        ' written as 2048, 2048 and then 904 bytes.
                        Dim buffer As Byte() = New Byte(2047) {}
                        bytesRead = s.Read(buffer, 0, buffer.Length)

                        While bytesRead > 0
                            requestStream.Write(buffer, 0, bytesRead)
                            Array.Clear(buffer, 0, buffer.Length)
                            bytesRead = s.Read(buffer, 0, buffer.Length)
                        End While
                    End If

                    requestStream.Close()
                End Using
                response = DirectCast(request.GetResponse(), System.Net.HttpWebResponse)
                responseStream = response.GetResponseStream()
                reader = New System.IO.StreamReader(responseStream)
                Dim responseData As String = reader.ReadToEnd()
                ' The response body is read and normalised but not returned. Success is decided
                ' only by GetResponse not throwing.
                responseData = responseData.Replace(vbLf, vbCrLf)
                isSuccess = True
            Catch ex As WebException
                ' The WebException message is the fallback. It is replaced below only when a
                ' server m:message could be extracted.
                errorMessage = ex.Message
                If ex.Response IsNot Nothing Then
                    Dim text As String = String.Empty
                    Dim code As String = String.Empty
                    Dim xdoc As XmlDocument = Nothing
                    Dim nsmgr As XmlNamespaceManager = Nothing
                    Try
                        xdoc = New XmlDocument()
                        xdoc.XmlResolver = Nothing
                        response = DirectCast(ex.Response, System.Net.HttpWebResponse)
                        responseStream = response.GetResponseStream()
                        reader = New System.IO.StreamReader(responseStream)
                        text = reader.ReadToEnd()
                        xdoc.LoadXml(text)
                        nsmgr = New XmlNamespaceManager(xdoc.NameTable)
                        If xdoc.DocumentElement.Attributes("xmlns:m") IsNot Nothing Then
                            nsmgr.AddNamespace("m", xdoc.DocumentElement.Attributes("xmlns:m").Value)
                        End If
                        ' Both m:message and m:code must be present, or the catch below runs. A
                        ' code such as "-123, Some.Type" is split on the comma and its first part
                        ' is parsed as an integer.
                        text = xdoc.DocumentElement.SelectSingleNode(".//m:message", nsmgr).InnerText
                        code = xdoc.DocumentElement.SelectSingleNode(".//m:code", nsmgr).InnerText
                        If code IsNot Nothing AndAlso Not String.IsNullOrEmpty(code) Then
                            Dim codes As String = code.Split(New Char(0) {","})(0)
                            Dim errorCode As Integer = Integer.Parse(codes)
                            ' This one server error code makes the method call itself again with
                            ' the same arguments. This attempt still ends with isSuccess False and
                            ' throws afterwards.
                            If errorCode = -2130575252 Then
                                UploadChunkedFile(requestUrl, webUrl, content)
                            End If
                        End If
                    Catch exc As Exception
                        ' A parse failure is logged, and text is cleared so that the WebException
                        ' message stays as the error.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "UploadChunkedFile", "Error message parsing exception", exc.Message)
                        text = String.Empty
                    End Try
                    If (Not String.IsNullOrEmpty(text)) Then
                        errorMessage = text
                    End If
                End If
                isSuccess = False
            Catch generalEx As Exception
                errorMessage = generalEx.Message
                isSuccess = False
            Finally
                ' Reader, streams and response are released on every path, including after a
                ' thrown exception.
                If reader IsNot Nothing Then
                    reader.Close()
                    reader.Dispose()
                    reader = Nothing
                End If
                If responseStream IsNot Nothing Then
                    responseStream.Close()
                    responseStream.Dispose()
                    responseStream = Nothing

                End If
                If requestStream IsNot Nothing Then
                    requestStream.Close()
                    requestStream.Dispose()
                    requestStream = Nothing
                End If
                If response IsNot Nothing Then
                    response.Close()
                    response = Nothing
                End If
                request = Nothing
            End Try
            ' Failure becomes an exception carrying errorMessage, so callers see either True or an
            ' exception.
            If (Not isSuccess) Then
                Throw New Exception(errorMessage)
            End If
            Return isSuccess
        End Function

        ''' <summary>
        ''' Returns an error message, empty on success, and sets coordinates ByRef to "POINT (lng
        ''' lat)" or "". If an exception is caught here, it is only logged and coordinates is left
        ''' as it was.
        ''' </summary>
        Public Function GetCoordinates(location As String, list As SPList, ByRef coordinates As String) As String

            Dim errorMessage As String = String.Empty
            Try
                Dim key As String = String.Empty
                key = Me._requestManager.CSOM.GetBingMapsKey(list)
                If (String.IsNullOrEmpty(key)) Then
                    errorMessage = "Unable to retrieve [Bing Maps Key] from the site."
                    coordinates = ""
                Else
                    ' For example, location "Paris" gives "<geo url>?q=Paris&o=xml&key=<key>". The
                    ' location text is placed into the query as given.
                    Dim requestUrl As String = String.Format("{0}?{1}", HttpRequestManager.GetManagementUrl(String.Empty, HttpRequestManager.SPWebServiceManagementName.GeoLocation), String.Concat("q=", location, "&o=xml&key=", key))
                    Dim XmlDoc As XmlDocument = Me.MakeRequest(requestUrl, errorMessage)
                    If XmlDoc Is Nothing Then
                        coordinates = ""
                    Else
                        ' The matching overload can return "" together with an error message when
                        ' there are zero or several candidates.
                        coordinates = Me.ParseXmlDocument(XmlDoc, location, errorMessage)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "GetCoordinates", ex.Message)
            End Try
            Return errorMessage
        End Function

        ''' <summary>
        ''' Reverse lookup: the point text is reduced to "lng,lat" and used as a path segment.
        ''' getAddress selects FormattedAddress over Name. The return value is the error message,
        ''' empty on success.
        ''' </summary>
        Public Function GetLocationInformation(point As String, list As SPList, ByRef address As String, getAddress As Boolean) As String
            Dim errorMessage As String = String.Empty
            Try

                ' Traced: "POINT (2.35 48.85)" becomes "2.35 48.85)", then "2.35,48.85)", then
                ' "2.35,48.85". Index 0 holds the longitude and index 1 the latitude.
                point = point.Substring(point.IndexOf("(") + 1)
                point = point.Replace(" ", ",")
                point = point.Replace(")", "")
                Dim locationArray As String() = point.Split(",")
                Dim key As String = String.Empty
                key = Me._requestManager.CSOM.GetBingMapsKey(list)
                If (String.IsNullOrEmpty(key)) Then
                    errorMessage = "Unable to retrieve [Bing Maps Key] from the site."
                    address = ""
                Else
                    ' The order is swapped to latitude first; the example above gives "<geo
                    ' url>48.85,2.35?o=xml&key=<key>". A point with no second number makes
                    ' locationArray(1) throw, and the catch returns ex.Message.
                    Dim requestUrl As String = String.Format("{0}{1},{2}", HttpRequestManager.GetManagementUrl(String.Empty, HttpRequestManager.SPWebServiceManagementName.GeoLocation), locationArray(1), String.Concat(locationArray(0), "?o=xml&key=", key))
                    Dim XmlDoc As XmlDocument = Me.MakeRequest(requestUrl, errorMessage)
                    If XmlDoc Is Nothing Then
                        address = ""
                    Else
                        address = Me.ParseXmlDocument(XmlDoc, getAddress)
                    End If
                End If
            Catch ex As Exception
                errorMessage = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "GetCoordinates", ex.Message)
            End Try
            Return errorMessage
        End Function

        ''' <summary>
        ''' GETs the URL with the process's default credentials, also applied to the proxy. It
        ''' returns the loaded document, or Nothing with errorMessage set. errorMessage is cleared
        ''' first so that success always leaves it empty.
        ''' </summary>
        Private Function MakeRequest(requestUrl As String, ByRef errorMessage As String) As XmlDocument
            Dim xDoc As XmlDocument = Nothing
            Try
                errorMessage = String.Empty
                Dim request As HttpWebRequest = CType(WebRequest.Create(requestUrl), HttpWebRequest)
                request.UseDefaultCredentials = True
                request.Proxy.Credentials = CredentialCache.DefaultCredentials
                Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                xDoc = New XmlDocument()
                xDoc.XmlResolver = Nothing
                xDoc.Load(response.GetResponseStream())
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "Make Request", ex.Message)
                errorMessage = ex.Message
            End Try
            Return xDoc
        End Function

        ''' <summary>
        ''' Returns the FormattedAddress or the Name of the first rest:Location. The loop returns on
        ''' its first pass, so several locations give the same result as one. It returns "" when
        ''' there is no location or when a node is missing.
        ''' </summary>
        Private Function ParseXmlDocument(xDoc As XmlDocument, getAddress As Boolean) As String
            Dim resut As String
            Try
                Dim strAddress As StringBuilder = New StringBuilder()
                Dim namespaceManager As XmlNamespaceManager = New XmlNamespaceManager(xDoc.NameTable)
                ' The namespace must match the reply's default namespace exactly; if it does not,
                ' SelectNodes finds nothing and the result is "".
                namespaceManager.AddNamespace("rest", "http://schemas.microsoft.com/search/local/ws/rest/v1")
                Dim location As XmlNodeList

                location = xDoc.SelectNodes("//rest:Location", namespaceManager)
                If location.Count = 1 Then
                    If getAddress = True Then
                        strAddress.AppendFormat("{0}", location(0).SelectSingleNode(".//rest:FormattedAddress", namespaceManager).InnerText)
                    Else
                        strAddress.AppendFormat("{0}", location(0).SelectSingleNode(".//rest:Name", namespaceManager).InnerText)
                    End If
                    Return strAddress.ToString()
                ElseIf location.Count > 1 Then
                    For Each Lo As XmlNode In location
                        If getAddress = True Then
                            strAddress.AppendFormat("{0}", Lo.SelectSingleNode(".//rest:FormattedAddress", namespaceManager).InnerText)
                        Else
                            strAddress.AppendFormat("{0}", Lo.SelectSingleNode(".//rest:Name", namespaceManager).InnerText)
                        End If
                        Return strAddress.ToString()
                    Next
                    resut = strAddress.ToString()
                Else
                    resut = String.Empty
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "ParseXmlDocument", ex.Message)
                resut = String.Empty
            End Try
            Return resut
        End Function

        ''' <summary>
        ''' Forward geocoding: a single location is used directly. With several, the first location
        ''' whose Name equals locationName wins, then one whose Locality equals it, then one whose
        ''' Locality equals the text before locationName's first comma, all ignoring case and outer
        ''' spaces. If a node is missing, the exception is logged, the result is Nothing and
        ''' errorMessage stays empty.
        ''' </summary>
        Private Function ParseXmlDocument(xDoc As XmlDocument, locationName As String, ByRef errorMessage As String) As String

            Dim resut As String
            Try
                errorMessage = String.Empty
                Dim namespaceManager As XmlNamespaceManager = New XmlNamespaceManager(xDoc.NameTable)
                namespaceManager.AddNamespace("rest", "http://schemas.microsoft.com/search/local/ws/rest/v1")
                Dim location As XmlNodeList

                location = xDoc.SelectNodes("//rest:Location", namespaceManager)
                If location.Count = 1 Then
                    Dim lat As String = location(0).SelectSingleNode(".//rest:Latitude", namespaceManager).InnerText
                    Dim lng As String = location(0).SelectSingleNode(".//rest:Longitude", namespaceManager).InnerText
                    ' The order is longitude then latitude; for example, latitude 48.85 and
                    ' longitude 2.35 give "POINT (2.35 48.85)".
                    resut = [String].Format("{0} ({1} {2})", "POINT", lng, lat)
                ElseIf location.Count > 1 Then
                    For Each Lo As XmlNode In location
                        Dim name As String = Lo.SelectSingleNode(".//rest:Name", namespaceManager).InnerText
                        Dim locality As String = Lo.SelectSingleNode(".//rest:Locality", namespaceManager).InnerText
                        If [String].Equals(name.Trim(), locationName.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                            Dim lat As String = Lo.SelectSingleNode(".//rest:Latitude", namespaceManager).InnerText
                            Dim lng As String = Lo.SelectSingleNode(".//rest:Longitude", namespaceManager).InnerText
                            Return [String].Format("{0} ({1} {2})", "POINT", lng, lat)
                        ElseIf [String].Equals(locality.Trim(), locationName.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                            Dim lat As String = Lo.SelectSingleNode(".//rest:Latitude", namespaceManager).InnerText
                            Dim lng As String = Lo.SelectSingleNode(".//rest:Longitude", namespaceManager).InnerText
                            Return [String].Format("{0} ({1} {2})", "POINT", lng, lat)
                        ElseIf [String].Equals(locality.Trim(), locationName.Split(",")(0).Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                            Dim lat As String = Lo.SelectSingleNode(".//rest:Latitude", namespaceManager).InnerText
                            Dim lng As String = Lo.SelectSingleNode(".//rest:Longitude", namespaceManager).InnerText
                            Return [String].Format("{0} ({1} {2})", "POINT", lng, lat)
                        End If
                    Next

                    ' This is reached only when several locations came back and none matched any
                    ' of the three tests.
                    errorMessage = "More than one matching location found."
                    resut = String.Empty
                Else
                    errorMessage = "No matching location found."
                    resut = String.Empty
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "ParseXmlDocument", ex.Message)

            End Try
            Return resut
        End Function

        ''' <summary>
        ''' This is the search entry point. It works only on an instance built with the search
        ''' constructor.
        ''' </summary>
        Public Sub OnCollect()
            Me.CollectSearchResult(Me._restSearchRequestManager)
        End Sub
        ''' <summary>
        ''' GETs the site-level search configuration export with an 18-second timeout. The default
        ''' scopes are sent only after that GET succeeds, so a failed request yields no scopes at
        ''' all. Each exported source is then reported from fixed child positions. Exceptions are
        ''' logged and nothing is returned.
        ''' </summary>
        Friend Function QueryResultSources(sender As IScopeCollectRequest)
            Dim httpRequest As System.Net.HttpWebRequest = Nothing
            Dim httpResponse As System.Net.HttpWebResponse = Nothing
            Dim responseStream As Stream = Nothing
            Try
                httpRequest = DirectCast(System.Net.WebRequest.Create($"{sender.Url}/_layouts/15/exportsearchconfiguration.aspx?level=site"), System.Net.HttpWebRequest)

                httpRequest.Credentials = _requestManager.Credentials
                httpRequest.Method = "GET"
                httpRequest.Timeout = 18000
                httpResponse = DirectCast(httpRequest.GetResponse(), System.Net.HttpWebResponse)
                AddDefaultScopeResults(sender)
                Dim xdoc As New XmlDocument
                xdoc.XmlResolver = Nothing
                responseStream = httpResponse.GetResponseStream()
                If (Not responseStream Is Nothing) Then
                    xdoc.Load(responseStream)
                    Dim sourceNodes As XmlNodeList = xdoc.GetElementsByTagName("Sources")
                    ' Only the first Sources element is read. If there is none, Item(0) is Nothing
                    ' and the loop throws; the exception is logged after the default scopes have
                    ' already been sent.
                    For Each node As XmlNode In sourceNodes.Item(0)
                        ' The positions are fixed: child 8 holds the definition, 12 the scope and
                        ' 6 the name. An export with a different child order would produce wrong
                        ' values or an index exception.
                        Dim scopeDef As String = node.ChildNodes(8).InnerText
                        Dim scope As String = node.ChildNodes(12).InnerText
                        Dim scopeName As String = node.ChildNodes(6).InnerText
                        sender.OnCollect(New ScopeRequestResult(scope, scopeName, scopeDef))
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "GetResultSources", ex.Message)
            Finally
                If Not responseStream Is Nothing Then
                    responseStream.Close()
                    responseStream.Dispose()
                    responseStream = Nothing
                End If
                If Not httpResponse Is Nothing Then

                    httpResponse.Close()
                    httpResponse = Nothing
                End If
                httpRequest = Nothing

            End Try
        End Function
        ''' <summary>
        ''' Reports a fixed set of name/id pairs as scopes, with an empty second argument. The id
        ''' goes in the third position, as the definition does for exported sources.
        ''' </summary>
        Private Sub AddDefaultScopeResults(sender As IScopeCollectRequest)
            Try
                Dim scopeDefinition As New Dictionary(Of String, String)
                scopeDefinition.Add("Documents", "e7ec8cee-ded8-43c9-beb5-436b54b31e84")
                scopeDefinition.Add("Items matching a content type", "5dc9f503-801e-4ced-8a2c-5d1237132419")
                scopeDefinition.Add("Items matching a tag", "e1327b9c-2b8c-4b23-99c9-3730cb29c3f7")
                scopeDefinition.Add("Items related to current user", "48fec42e-4a92-48ce-8363-c2703a40e67d")
                scopeDefinition.Add("Items with same keyword as this item", "5c069288-1d17-454a-8ac6-9c642a065f48")
                scopeDefinition.Add("Local People Results", "b09a7990-05ea-4af9-81ef-edfab16c4e31")
                scopeDefinition.Add("Local Reports And Data Results", "203fba36-2763-4060-9931-911ac8c0583b")
                scopeDefinition.Add("Local SharePoint Results", "8413cd39-2156-4e00-b54d-11efd9abdb89")
                scopeDefinition.Add("Local Video Results", "78b793ce-7956-4669-aa3b-451fc5defebf")
                scopeDefinition.Add("Pages", "5e34578e-4d08-4edc-8bf3-002acf3cdbcc")
                scopeDefinition.Add("Pictures", "38403c8c-3975-41a8-826e-717f2d41568a")
                scopeDefinition.Add("Popular", "97c71db1-58ce-4891-8b64-585bc2326c12")
                scopeDefinition.Add("Recently changed items", "ba63bbae-fa9c-42c0-b027-9a878f16557c")
                scopeDefinition.Add("Recommended Items", "ec675252-14fa-4fbe-84dd-8d098ed74181")
                For Each pair As KeyValuePair(Of String, String) In scopeDefinition
                    sender.OnCollect(New ScopeRequestResult(pair.Key, String.Empty, pair.Value))
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "AddDefaultScope", ex.Message)
            End Try

        End Sub
        ''' <summary>
        ''' BuildSearchQuery must run before XmlString is read, because XmlString then holds the
        ''' full request URL that is fetched by GET.
        ''' </summary>
        Private Sub CollectSearchResult(sender As ISearchCollectRequest)

            Try
                sender.SearchQuery.BuildSearchQuery()
                SendRestRequestManager(sender.SearchQuery.XmlString.ToString())
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "CollectSearchResult", ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Fetches one page of search XML. The cancel flag is checked only after the download and
        ''' before any row is processed. Every failure is logged, not rethrown.
        ''' </summary>
        Private Sub SendRestRequestManager(qry As String)
            Dim httpRequest As HttpWebRequest = Nothing
            Dim httpResponse As HttpWebResponse = Nothing
            Dim responseStream As Stream = Nothing
            Try
                httpRequest = CType(System.Net.WebRequest.Create(qry), HttpWebRequest)

                httpRequest.Credentials = _requestManager.Credentials
                httpRequest.Method = "GET"
                ' The manager's credential configuration is applied after Credentials is set, so
                ' it can adjust the request before it is sent.
                Me._requestManager.AssociateCredentialConfiguration(httpRequest)
                httpResponse = CType(httpRequest.GetResponse(), HttpWebResponse)
                Dim resultDoc As New XmlDocument
                resultDoc.XmlResolver = Nothing
                responseStream = httpResponse.GetResponseStream()
                resultDoc.Load(responseStream)
                If Not _requestManager.CancelRequested Then
                    ProcessRestResultResults(resultDoc)
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "SendRestRequestManager", "Request Cancelled")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "SendRestRequestManager", ex.Message)
            Finally
                If responseStream IsNot Nothing Then
                    responseStream.Close()
                    responseStream.Dispose()
                    responseStream = Nothing
                End If
                If httpResponse IsNot Nothing Then
                    httpResponse.Close()
                    httpResponse = Nothing
                End If
                httpRequest = Nothing
            End Try
        End Sub
        ''' <summary>
        ''' Reads the totals, then turns each d:Cells element into one SearchRequestResult raised on
        ''' the search request. Both TotalRows and TotalRowsIncludingDuplicates must be present,
        ''' otherwise the catch logs and no row is raised. Nothing is returned.
        ''' </summary>
        Private Function ProcessRestResultResults(XMLDoc As XmlDocument)
            Try
                Dim nsManager As XmlNamespaceManager = New XmlNamespaceManager(XMLDoc.NameTable)
                nsManager.AddNamespace("d", "http://schemas.microsoft.com/ado/2007/08/dataservices")
                'Retrieves values from from REST service XML result
                Dim resultNodes As XmlNodeList = XMLDoc.SelectNodes("//d:Table/d:Rows/d:element/d:Cells", nsManager)
                Dim totalRows As XmlNodeList = XMLDoc.SelectNodes("//d:TotalRows", nsManager)
                ' The text is assigned straight to Count, so a value that cannot be converted
                ' throws here, before any row is raised.
                Me._restSearchRequestManager.SearchQuery.Count = totalRows.Item(0).InnerText
                Long.TryParse(totalRows.Item(0).InnerText, currentItemCount)
                Dim totalCount As XmlNodeList = XMLDoc.SelectNodes("//d:TotalRowsIncludingDuplicates", nsManager)
                Dim duplicates As String = totalCount.Item(0).InnerText
                ' Cancellation is checked before each row, so a cancel stops midway, after earlier
                ' rows have already been reported.
                For Each node As XmlElement In resultNodes
                    Dim title As String = String.Empty
                    Dim path As String = String.Empty
                    Dim contentclass As String = String.Empty
                    ' A row with no date cell keeps DateTime.MinValue.
                    Dim modifiedDate As DateTime = Nothing
                    Dim createdDate As DateTime = Nothing
                    If (Me._requestManager.CancelRequested) Then

                        ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager.RestSearchRequestManager", "ProcessResultResult", "Cancelled")
                        Return Nothing
                    End If
                    For Each child As XmlElement In node.ChildNodes
                        ' Each cell holds the key in child 0 and the value in child 1, and keys
                        ' are compared in lower case; for example, Key "Title" with Value "Report"
                        ' sets title to "Report". Unknown keys are ignored.
                        Select Case (child.ChildNodes(0).InnerText.ToLower)
                            Case "title"

                                title = child.ChildNodes(1).InnerText

                            Case "path"

                                path = child.ChildNodes(1).InnerText

                            Case "lastmodifiedtime"

                                modifiedDate = GetDateTime(child.ChildNodes(1).InnerText)
                            Case "created"

                                createdDate = GetDateTime(child.ChildNodes(1).InnerText)
                            Case "contentclass"
                                contentclass = child.ChildNodes(1).InnerText

                        End Select
                    Next
                    Dim itemResult As SearchRequestResult = New SearchRequestResult(path, title, createdDate, modifiedDate, contentclass)
                    'This code is added for people search result
                    If (path.Contains("?ID=")) Then
                        ' For example, ".../sites/a/Lists/T/DispForm.aspx?ID=5" gives the ListUrl
                        ' ".../sites/a/Lists/T".
                        itemResult.ListUrl = path.Substring(0, path.LastIndexOf("/"))
                    End If
                    'Raise the event for total no of item count
                    itemResult.ItemCount = currentItemCount
                    Me._restSearchRequestManager.OnCollect(itemResult)
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager.RestSearchRequestManager", "ProcessResultResult", ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Keeps only the text before the first space, so a value "A B" holding two dates is parsed
        ''' as "A". Convert.ToDateTime uses the current culture. Any parse failure is logged and
        ''' gives DateTime.MinValue.
        ''' </summary>
        Private Function GetDateTime(dateTimeString As String) As DateTime
            Dim datePart As DateTime = Nothing
            Try
                Dim dateCollection As String() = dateTimeString.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                If dateCollection.Length > 0 Then
                    dateTimeString = dateCollection(0)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager.RestSearchRequestManager", "GetDateTime", "Handling multiple modified / created date values", datePart, ex.Message)
            End Try
            Try
                datePart = Convert.ToDateTime(dateTimeString)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager.RestSearchRequestManager", "GetDateTime", "Parsing modified / created date", datePart, ex.Message)
            End Try
            Return datePart
        End Function

        ''' <summary>
        ''' Retrieve related item based on passed lookup field value
        ''' </summary>
        Public Function GetRelatedItemURL(topsiteUrl As String, requestManager As HttpRequestManager, columnValue As String, sourceList As SPList, ByRef errorMesssage As String) As String
            ' columnValue is split on commas into groups of three segments per lookup (id, web,
            ' list). The method returns the item URLs found, joined by ";", and fills the name
            ' fields the same way. Any exception stops the loop, sets errorMesssage and returns
            ' the URLs gathered so far.
            Dim builder As System.Text.StringBuilder = New StringBuilder()
            errorMesssage = String.Empty
            _webName = String.Empty
            _listName = String.Empty
            _itemName = String.Empty
            Try
                Dim dataCollection As String() = columnValue.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
                Dim count As Integer = dataCollection.Count()
                If count >= 3 Then
                    ' A crawl runs only while the cache is empty and no crawl has completed, so at
                    ' most one crawl per instance normally happens.
                    Dim isWebUrlCollected As Boolean = (_webCollection.Count = 0) And Not isAllTopsitesCollected
                    If isWebUrlCollected Then
                        GetAllWebUrl(topsiteUrl, requestManager.Credentials)
                    End If
                    ' index points at the web segment, so with index 1, 4, 7 the id is at index-1
                    ' and the list at index+1. Six segments make two lookups; a count that is not
                    ' a multiple of three makes index+1 run past the end and throw.
                    For index As Integer = 1 To count - 1 Step 3
                        ' Two characters after the first colon are skipped. A segment such as
                        ' x:null therefore yields "ull", which the next check treats as "item is
                        ' in the source list".
                        Dim lookupWebURL As String = dataCollection(index).Substring(dataCollection(index).IndexOf(":") + 2)
                        lookupWebURL = lookupWebURL.Replace("""", "")
                        ' Takes the text after the first colon up to the last "}" and removes
                        ' quotes; for example, x:"{G}"} gives {G}, which New Guid accepts.
                        Dim listGuid As String = dataCollection(index + 1).Substring(dataCollection(index + 1).IndexOf(":") + 1)
                        listGuid = listGuid.Substring(0, listGuid.LastIndexOf("}")).Replace("""", "")
                        Dim id As String = dataCollection(index - 1).Substring(dataCollection(index - 1).IndexOf(":") + 1)
                        If String.Equals("ull", lookupWebURL) Then
                            _webName = String.Concat(_webName, ";", sourceList.ParentWeb.Title)
                            _listName = String.Concat(_listName, ";", sourceList.Title)
                            Dim idField As SPField = sourceList.Fields.Item("ID")
                            Dim currentItem As SPListItem = sourceList.GetItemByReference(idField, id)
                            _itemName = String.Concat(_itemName, ";", currentItem.Name)
                            builder.AppendFormat(";{0}", currentItem.AbsoluteUrl)
                        Else
                            ' lookupWebURL is compared with the cached web Ids (dictionary
                            ' values), and the matching URL key is used. With no match, the lookup
                            ' falls back to topsiteUrl.
                            Dim urlCollection As IEnumerable(Of String) = _webCollection.Where(Function(urlValue) urlValue.Value.Equals(lookupWebURL)).[Select](Function(urlValue) urlValue.Key)
                            Dim webUrl As Object
                            Dim remoteType As RemoteObjectType
                            If urlCollection.Count() = 0 Then
                                webUrl = requestManager.Soap.GetRemoteObject(topsiteUrl, remoteType)
                            Else
                                webUrl = requestManager.Soap.GetRemoteObject(urlCollection.First(), remoteType)
                            End If

                            ' Only a Web result is used. Anything else appends a placeholder URL
                            ' but no names, so the name fields can end up with fewer entries than
                            ' the returned URLs.
                            If remoteType = RemoteObjectType.Web Then
                                Dim lookupWeb As SPWeb = CType(webUrl, SPWeb)
                                _webName = String.Concat(_webName, ";", lookupWeb.Title)
                                ' An empty list GUID means the item is looked up by ID in the
                                ' source list, even though the web title comes from the looked-up
                                ' web.
                                If String.IsNullOrEmpty(listGuid) Then
                                    _listName = String.Concat(_listName, ";", sourceList.Title)

                                    Dim idField As SPField = sourceList.Fields.Item("ID")
                                    Dim currentItem As SPListItem = sourceList.GetItemByReference(idField, id)
                                    If Not currentItem Is Nothing Then
                                        _itemName = String.Concat(_itemName, ";", currentItem.Name)
                                        builder.AppendFormat(";{0}", currentItem.AbsoluteUrl)
                                    End If
                                Else
                                    Dim list As SPList = lookupWeb.Lists.Item(New Guid(listGuid))
                                    If Not list Is Nothing Then
                                        _listName = String.Concat(_listName, ";", list.Title)
                                        Dim idField As SPField = list.Fields.Item("ID")
                                        Dim currentItem As SPListItem = list.GetItemByReference(idField, id)
                                        If (Not currentItem Is Nothing) Then
                                            _itemName = String.Concat(_itemName, ";", currentItem.Name)
                                            builder.AppendFormat(";{0}", currentItem.AbsoluteUrl)
                                        End If
                                    End If

                                End If
                            Else
                                builder.AppendFormat(";item not found")
                            End If
                        End If
                    Next
                End If

            Catch ex As Exception
                errorMesssage = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "GetRelatedItemURL", ex.Message)
            End Try
            ' Only the returned string loses its leading ";" (for example, ";u1;u2" becomes
            ' "u1;u2"); the name properties keep theirs.
            Return builder.ToString().TrimStart(";")
        End Function

        ''' <summary>
        ''' Reads the web's subwebs from the Atom XML of /_api/web/webs, caches each Url with its
        ''' Id, then recurses depth-first into every subweb. The credential parameter is only passed
        ''' down; the requests use the manager's credentials. An exception at one level is logged
        ''' and stops that level's remaining work.
        ''' </summary>
        Private Sub GetAllWebUrl(ByVal site_collection_url As String, credential As Net.NetworkCredential)
            Dim webList As New Dictionary(Of String, String)
            Try
                Dim request As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create($"{site_collection_url}/_api/web/webs"), System.Net.HttpWebRequest)

                request.Credentials = _requestManager.Credentials
                request.Method = "GET"
                Me._requestManager.AssociateCredentialConfiguration(request)
                Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Dim xml As New XmlDocument
                xml.XmlResolver = Nothing
                xml.Load(response.GetResponseStream())
                Dim nodeList As XmlNodeList = xml.GetElementsByTagName("entry")
                For Each node As XmlNode In nodeList
                    Dim childNodes As XmlNodeList = node.ChildNodes
                    ' This relies on the Atom entry layout: the last child of an entry is the
                    ' content element, and its last child holds the d: properties.
                    Dim n As XmlNode = childNodes.Item(childNodes.Count - 1).LastChild
                    ' First throws when d:Id or d:Url is missing, and the catch then ends this
                    ' level of the crawl.
                    Dim id As String = (From element As Object In n Select element = CType(element, System.Xml.XmlElement) Where element.Name.Equals("d:Id") Select element.InnerText).First()
                    Dim webUrl As String = (From element As Object In n Select element = CType(element, System.Xml.XmlElement) Where element.Name.Equals("d:Url") Select element.InnerText).First()
                    ' The cache keeps the first Id seen for a URL. webList collects only this
                    ' response's webs so that the recursion visits each of them once.
                    If Not Me._webCollection.ContainsKey(webUrl) Then
                        Me._webCollection.Add(webUrl, id)
                    End If
                    webList.Add(webUrl, id)
                Next
                For Each url In webList
                    GetAllWebUrl(url.Key, credential)
                Next
                'Update the collection flag
                Me.isAllTopsitesCollected = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "GetAllWebUrl", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Each name property reflects only the most recent GetRelatedItemURL call and starts with
        ''' ";"; for example, two resolved lookups give ";Web A;Web B".
        ''' </summary>
        Public ReadOnly Property WebName() As String
            Get
                Return _webName
            End Get
        End Property

        Public ReadOnly Property ListName() As String
            Get
                Return _listName
            End Get
        End Property

        Public ReadOnly Property ItemName() As String
            Get
                Return _itemName
            End Get
        End Property
    End Class
End Namespace
