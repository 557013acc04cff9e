' Moves data between the application and SharePoint sites over HTTP and turns the XML replies into
' result items, location text and id lists. Uploads go through PostData, PostDataAsync,
' UploadStreamWithRetry or UploadStreamInChunks. Each of them first reloads the shared
' connection's sites XML when it is missing or the session has expired, then copies it into a
' request header. Search runs from ExecuteSearch through RunSearch and ExecuteQuery to
' ParseSearchResults, which feeds FileInfo items to the collector given at construction.
' CollectListItems feeds an ItemCollector the same way, and FetchLocationDetails and
' FetchLocationByKey query a service built with ManagementType.GeoLocation through
' LoadXmlDocument. BuildTargetList resolves encoded references using a sub-site map cached by
' LoadSubSites and fills the strings read back through WebIds, ListIds and ItemIds; the two stream
' uploads rethrow failures, while the other methods log errors or return them as text.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Xml.XPath
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Logging

Namespace App.SharePointSync
    Public Class SharePointRemoteClient

#Region "Variables"
        ''' <summary>
        ''' Connection shared by nearly every request here: it supplies credentials, the auth type,
        ''' cookies, the sites XML header value and session state, and LoadSitesXml and
        ''' MarkProbeFailed are called on it, so calls on this instance affect later ones.
        ''' </summary>
        Private _connection As SharePointConnection
        Private _completedEvent As System.Threading.AutoResetEvent
        ''' <summary>
        ''' Receives parsed search results through OnCollect; only the second constructor sets it,
        ''' so search paths need that constructor.
        ''' </summary>
        Private _resultCollector As SearchQueries.IResultCollector
        ''' <summary>
        ''' Starts at 1 and is replaced by ParseSearchResults with the total parsed from a reply, or
        ''' 0 when that text is not a number; every FileInfo from the reply carries it as Count.
        ''' </summary>
        Private _totalResults As Long = 1
        ''' <summary>
        ''' Maps the first µг() text of each sub-site entry found by LoadSubSites to its first µд()
        ''' text; BuildTargetList searches it by value and uses a matching key as a URL. It lives as
        ''' long as this instance, so later calls reuse it.
        ''' </summary>
        Private _siteMap As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ''' <summary>
        ''' Set once a LoadSubSites call finishes its walk; together with an empty map it decides
        ''' whether BuildTargetList loads the map at all.
        ''' </summary>
        Private _siteMapLoaded As Boolean = False
        ''' <summary>
        ''' Id lists built by BuildTargetList and exposed through WebIds, ListIds and ItemIds; each
        ''' BuildTargetList call clears them first, so they describe only its last call.
        ''' </summary>
        Private _webIds As String
        Private _listIds As String
        Private _itemIds As String
#End Region

        ''' <summary>
        ''' Builds a client for upload, location and list calls with no result collector, so
        ''' ExecuteSearch here ends in a NullReferenceException that RunSearch logs.
        ''' </summary>
        Friend Sub New(oManagement As SharePointConnection)
            _connection = oManagement
        End Sub

        ''' <summary>
        ''' Builds a client that can also run searches; rows parsed by ParseSearchResults are
        ''' delivered to oSearchCollector.
        ''' </summary>
        Friend Sub New(oManagement As SharePointConnection, oSearchCollector As SearchQueries.IResultCollector, Optional LOG_TOTAL_TIME As Boolean = False)
            _connection = oManagement
            _resultCollector = oSearchCollector
            _completedEvent = New System.Threading.AutoResetEvent(False)
        End Sub

        ''' <summary>
        ''' Starts an upload of fileContents to webTitleUrl and returns at once; the outcome reaches
        ''' listener.OnUploadedCompleted through the UploadDataCompleted event, not through a return
        ''' value.
        ''' </summary>
        Public Sub PostDataAsync(ByVal listener As IUploadCompletionListener, ByVal webTitleUrl As String, ByVal listName As String, ByVal fileContents As Byte())
            Dim uploadBytes As Byte() = fileContents
            Try
                Dim proxy As RemoteWebClient
                Dim wcomponent As String

                Try
                    proxy = New RemoteWebClient
                    wcomponent = String.Empty
                    proxy.Credentials = _connection.Credentials
                    proxy.SiteConnection = _connection

                    ' Reload the sites XML when none is cached or the session has expired, so the
                    ' header below carries a current value; listName with trailing slashes removed
                    ' is the URL given to LoadSitesXml. The other upload methods repeat this check
                    ' before their requests.
                    If String.IsNullOrEmpty(_connection.SitesXml) OrElse _connection.IsSessionExpired Then
                        _connection.LoadSitesXml(listName.TrimEnd("/"c))
                    End If

                    wcomponent = _connection.SitesXml
                    ' The header named by ite() carries the sites XML, as it does in the other
                    ' upload methods.
                    proxy.Headers(SharePointDefinition.ResourceStrings.ite()) = wcomponent
                    ' The handler is attached before UploadDataAsync, so the completion event
                    ' cannot fire before someone listens; a new client per call keeps handlers
                    ' from piling up across uploads.
                    AddHandler proxy.UploadDataCompleted, AddressOf listener.OnUploadedCompleted
                    proxy.UploadDataAsync(New Uri(webTitleUrl), uploadBytes)
                Catch ex As Exception

                End Try

            Finally
                If uploadBytes IsNot Nothing Then
                    uploadBytes = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Uploads fileContents synchronously and reports the outcome as text: String.Empty means
        ''' success, anything else is the server's error message, the raw error body or an exception
        ''' message. Failed uploads come back as text, not as exceptions, so callers must test the
        ''' returned string.
        ''' </summary>
        Public Function PostData(ByVal webTitleUrl As String, ByVal listName As String, ByVal fileContents As Byte()) As String
            Using proxy As New RemoteWebClient
                Dim wcomponent As String = String.Empty
                Dim sElement As String = String.Empty
                Try
                    proxy.Credentials = _connection.Credentials
                    proxy.SiteConnection = _connection

                    ' Same session check as in PostDataAsync, using listName without trailing
                    ' slashes.
                    If String.IsNullOrEmpty(_connection.SitesXml) OrElse _connection.IsSessionExpired Then
                        _connection.LoadSitesXml(listName.TrimEnd("/"c))
                    End If

                    wcomponent = _connection.SitesXml

                    proxy.Headers(SharePointDefinition.ResourceStrings.ite()) = wcomponent
                    ' UploadData blocks until the server answers; a WebException from it is
                    ' handled below, and reaching the next line means success.
                    proxy.UploadData(New Uri(webTitleUrl), fileContents)
                    Return String.Empty
                Catch ex As WebException
                    ' Start with the exception message; it stays the result when no response is
                    ' attached, as with a timeout or a failed name lookup.
                    sElement = ex.Message
                    If ex.Response IsNot Nothing Then
                        Dim oResponse As HttpWebResponse = DirectCast(ex.Response, HttpWebResponse)
                        Dim responseUrl As String = oResponse.ResponseUri.AbsolutePath
                        ' The body is read fully and both reader and response are closed before
                        ' parsing, so the connection is released even if the XML step fails.
                        Dim oResponseStream As Stream = oResponse.GetResponseStream()
                        Dim responseReader As StreamReader = New StreamReader(oResponseStream)
                        Dim responseText As String = responseReader.ReadToEnd()
                        responseReader.Close()
                        oResponse.Close()

                        Try
                            Dim doc As XmlDocument = New XmlDocument()
                            doc.LoadXml(responseText)

                            Dim manager As XmlNamespaceManager = New XmlNamespaceManager(doc.NameTable)

                            ' When the root element has the itq() attribute, its value is bound to
                            ' the prefix ekx() so the itr() path can be resolved against that
                            ' namespace.
                            If doc.DocumentElement.Attributes(SharePointDefinition.ResourceStrings.itq()) IsNot Nothing Then
                                manager.AddNamespace(SharePointDefinition.ResourceStrings.ekx(), doc.DocumentElement.Attributes(SharePointDefinition.ResourceStrings.itq()).Value)
                            End If

                            ' If the root has no itr() node, SelectSingleNode returns Nothing and
                            ' reading InnerText throws, which falls to the Catch below.
                            Dim errorMessage As String = doc.DocumentElement.SelectSingleNode(SharePointDefinition.ResourceStrings.itr(), manager).InnerText

                            sElement = errorMessage
                        Catch ex1 As Exception
                            ' A body that is not XML, or has no matching node, is returned as it
                            ' is, so the caller still sees the server's text.
                            sElement = responseText
                        End Try

                    End If

                    Return sElement

                Catch ex3 As Exception
                    ' Non-web failures, such as a malformed webTitleUrl rejected by the Uri
                    ' constructor, return their message.
                    sElement = ex3.Message

                    Return sElement

                End Try

            End Using

        End Function

        ''' <summary>
        ''' Uploads a stream in two steps: a request to listName whose reply is closed unread, then
        ''' a request to webTitleUrl carrying the stream as its body. It returns True on success and
        ''' otherwise throws an Exception whose message is the failure text. On certain error codes
        ''' in the server's reply, or when that reply cannot be read, it calls itself once with
        ''' bIsStreamExecuted False, which blocks any further retry; two of those paths first call
        ''' MarkProbeFailed on the connection.
        ''' </summary>
        Public Function UploadStreamWithRetry(ByVal webTitleUrl As String, ByVal listName As String, metadata As System.IO.Stream, Optional ByVal bIsStreamExecuted As Boolean = True) As Boolean
            Dim reqStream As System.IO.Stream = Nothing
            Dim metadataStream As System.IO.Stream = metadata

            Dim destPath As String = webTitleUrl
            Dim strServerUrl As String = [listName]
            Dim bStatus As Boolean = True

            Dim sFailureDetail As String = String.Empty
            Dim readstrm As System.IO.Stream = Nothing
            Dim sentrstream As System.IO.StreamReader = Nothing
            Dim httpreq As HttpWebRequest = Nothing
            Dim httpres As HttpWebResponse = Nothing

            Try

                Dim iRecordCount As Integer = 0
                Dim wcomponent As String = String.Empty
                ' One credential cache is built for the first request and reused by the second, so
                ' both requests use the same credential under the same scheme, registered for the
                ' strServerUrl URI.
                Dim credcache As New CredentialCache()

                ' Basic, Ntlm and Negotiate each take a scheme name from ResourceStrings and set
                ' their own pre-authentication and connection-sharing options; any other type
                ' passes the connection's credentials directly without a cache.
                If (_connection.WindowsAuthType = RequestManagement.WindowsAuthenticationType.Basic) Then
                    credcache.Add(New Uri(strServerUrl), SharePointDefinition.ResourceStrings.А(), _connection.Credentials)
                    httpreq = DirectCast(HttpWebRequest.Create(strServerUrl), HttpWebRequest)
                    httpreq.Credentials = credcache
                    httpreq.PreAuthenticate = True
                ElseIf (_connection.WindowsAuthType = RequestManagement.WindowsAuthenticationType.Ntlm) Then
                    credcache.Add(New Uri(strServerUrl), SharePointDefinition.ResourceStrings.ϊ(), _connection.Credentials)
                    httpreq = DirectCast(HttpWebRequest.Create(strServerUrl), HttpWebRequest)
                    httpreq.Credentials = credcache
                    httpreq.PreAuthenticate = False
                    ' UnsafeAuthenticatedConnectionSharing lets later requests reuse the already
                    ' authenticated connection instead of repeating the handshake.
                    httpreq.UnsafeAuthenticatedConnectionSharing = True
                ElseIf (_connection.WindowsAuthType = RequestManagement.WindowsAuthenticationType.Negotiate) Then
                    credcache.Add(New Uri(strServerUrl), SharePointDefinition.ResourceStrings.Л(), _connection.Credentials)
                    httpreq = DirectCast(HttpWebRequest.Create(strServerUrl), HttpWebRequest)
                    httpreq.Credentials = credcache
                    httpreq.UnsafeAuthenticatedConnectionSharing = True
                Else
                    httpreq = DirectCast(HttpWebRequest.Create(strServerUrl), HttpWebRequest)
                    httpreq.Credentials = _connection.Credentials
                End If
                _connection.ApplyAuthentication(httpreq)

                httpreq.UserAgent = SharePointDefinition.ResourceStrings.dyk()
                httpreq.Method = SharePointDefinition.ResourceStrings.П()
                ' Timeout is in milliseconds: 1800000 ms is 30 minutes, the same limit the upload
                ' request gets below.
                httpreq.Timeout = 1800000
                ' The reply to this first request is closed unread; only a thrown WebException
                ' matters, and it skips the upload and goes straight to the error handling below.
                httpres = DirectCast(httpreq.GetResponse(), HttpWebResponse)
                httpres.Close()

                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.itk(), SharePointDefinition.ResourceStrings.itl())
                ' A fresh request is built for the upload itself; credcache is reused as it is, so
                ' no new cache entries are added for destPath.
                httpreq = DirectCast(HttpWebRequest.Create(destPath), HttpWebRequest)
                If (_connection.WindowsAuthType = RequestManagement.WindowsAuthenticationType.Basic) Then
                    httpreq.Credentials = credcache
                    httpreq.PreAuthenticate = True
                ElseIf (_connection.WindowsAuthType = RequestManagement.WindowsAuthenticationType.Ntlm) Then
                    httpreq.Credentials = credcache
                    httpreq.UnsafeAuthenticatedConnectionSharing = True
                ElseIf (_connection.WindowsAuthType = RequestManagement.WindowsAuthenticationType.Negotiate) Then
                    httpreq.Credentials = credcache
                    httpreq.PreAuthenticate = True
                    httpreq.UnsafeAuthenticatedConnectionSharing = True
                Else
                    httpreq.Credentials = _connection.Credentials
                End If

                httpreq.UserAgent = SharePointDefinition.ResourceStrings.dyk()
                httpreq.Method = SharePointDefinition.ResourceStrings.ғ()
                ' Write-stream buffering follows the connection's WindowsProbeFailed flag; a retry
                ' builds this request again and reads the flag anew, after MarkProbeFailed where
                ' that path calls it.
                httpreq.AllowWriteStreamBuffering = _connection.WindowsProbeFailed
                httpreq.Timeout = 1800000
                _connection.ApplyAuthentication(httpreq)
                httpreq.ContentType = SharePointDefinition.ResourceStrings.itm()

                ' Same session check as the other uploads, keyed on strServerUrl, which is
                ' listName.
                If String.IsNullOrEmpty(_connection.SitesXml) OrElse _connection.IsSessionExpired Then
                    _connection.LoadSitesXml(strServerUrl.TrimEnd("/"c))
                End If

                wcomponent = _connection.SitesXml
                httpreq.Headers(SharePointDefinition.ResourceStrings.ite()) = wcomponent
                ' ContentLength must equal the bytes written below; because the copy starts from
                ' Position 0, it is the whole stream that is sent, whatever its position on entry.
                httpreq.ContentLength = metadataStream.Length
                reqStream = httpreq.GetRequestStream

                If metadataStream IsNot Nothing Then
                    metadataStream.Position = 0
                    ' The upper bound is inclusive, so this buffer holds 4096 bytes; chunks are
                    ' forwarded until Read returns 0.
                    Dim byteBuffer(4095) As Byte

                    iRecordCount = metadataStream.Read(byteBuffer, 0, byteBuffer.Length)
                    Do While iRecordCount > 0
                        reqStream.Write(byteBuffer, 0, iRecordCount)
                        Array.Clear(byteBuffer, 0, byteBuffer.Length)
                        iRecordCount = metadataStream.Read(byteBuffer, 0, byteBuffer.Length)
                    Loop
                End If

                ' The request stream is closed before GetResponse so the body is complete when the
                ' reply is requested.
                reqStream.Close()
                httpres = DirectCast(httpreq.GetResponse(), HttpWebResponse)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.itk(), SharePointDefinition.ResourceStrings.itn())
                readstrm = httpres.GetResponseStream
                sentrstream = New System.IO.StreamReader(readstrm)
                Dim data As String = sentrstream.ReadToEnd
                data = data.Replace(SharePointDefinition.ResourceStrings.gzx(), SharePointDefinition.ResourceStrings.fir())
                bStatus = True
            Catch wex As WebException
                sFailureDetail = wex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.itk(), SharePointDefinition.ResourceStrings.ito(), sFailureDetail)
                bStatus = False
                If wex.Response IsNot Nothing Then
                    Dim responseText As String = String.Empty
                    Dim sdessage As String = String.Empty
                    Dim doc As XmlDocument = Nothing
                    Dim manager As XmlNamespaceManager = Nothing

                    Try
                        doc = New XmlDocument()
                        ' The failed reply's body is read and logged before parsing, so the raw
                        ' text is recorded even when it is not XML.
                        httpres = DirectCast(wex.Response, HttpWebResponse)
                        readstrm = httpres.GetResponseStream
                        sentrstream = New System.IO.StreamReader(readstrm)
                        responseText = sentrstream.ReadToEnd
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.itk(), SharePointDefinition.ResourceStrings.itp(), responseText)

                        doc.LoadXml(responseText)
                        manager = New XmlNamespaceManager(doc.NameTable)

                        If (doc.DocumentElement.Attributes(SharePointDefinition.ResourceStrings.itq()) IsNot Nothing) Then
                            manager.AddNamespace(SharePointDefinition.ResourceStrings.ekx(), doc.DocumentElement.Attributes(SharePointDefinition.ResourceStrings.itq()).Value)
                        End If

                        ' responseText becomes the itr() node text, which is later used as the
                        ' thrown message; a missing node throws and goes to the Catch below.
                        responseText = doc.DocumentElement.SelectSingleNode(SharePointDefinition.ResourceStrings.itr(), manager).InnerText

                        sdessage = doc.DocumentElement.SelectSingleNode(SharePointDefinition.ResourceStrings.its(), manager).InnerText

                        If sdessage IsNot Nothing AndAlso Not String.IsNullOrEmpty(sdessage) Then
                            ' The its() text is split on commas and its first field parsed as an
                            ' integer code; text of the form code,rest gives code. A non-numeric
                            ' first field makes Integer.Parse throw, which also goes to the Catch.
                            Dim hrCode As Integer = Integer.Parse(sdessage.Split(","c)(0))
                            ' Retries happen only on the first attempt: bIsStreamExecuted is
                            ' cleared before each recursive call and the call itself passes False,
                            ' so a failing retry can never start a third attempt.
                            If bIsStreamExecuted Then
                                ' For either of these two codes the upload is repeated once
                                ' without touching the probe state, and Exit Try skips the check
                                ' below.
                                If (hrCode = -2130575252) OrElse (hrCode = -2130575251) Then
                                    bIsStreamExecuted = False
                                    ' If this retry throws, the inner Catch below receives it,
                                    ' finds bIsStreamExecuted already False and does not retry;
                                    ' bStatus stays False and the outer failure text is thrown.
                                    bStatus = UploadStreamWithRetry(destPath, strServerUrl, metadata, False)
                                    Exit Try
                                End If
                            End If

                            ' For this code the connection is marked through MarkProbeFailed
                            ' before the single retry, so the retry's upload request reads
                            ' WindowsProbeFailed after that call.
                            If bIsStreamExecuted AndAlso hrCode = -2147024891 Then
                                _connection.MarkProbeFailed()
                                bIsStreamExecuted = False
                                bStatus = UploadStreamWithRetry(destPath, strServerUrl, metadata, False)
                            End If
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.itk(), SharePointDefinition.ResourceStrings.itt(), ex.Message)
                        If bIsStreamExecuted Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.itk(), SharePointDefinition.ResourceStrings.itu())
                            _connection.MarkProbeFailed()
                            bStatus = UploadStreamWithRetry(destPath, strServerUrl, metadata, False)
                        End If
                        ' Clearing responseText makes the thrown message fall back to the
                        ' WebException message.
                        responseText = String.Empty
                    End Try

                    ' When a server message was extracted, it replaces the WebException message as
                    ' failure text; codes matching no retry rule end with bStatus False and that
                    ' text is thrown.
                    If Not String.IsNullOrEmpty(responseText) Then
                        sFailureDetail = responseText
                    End If
                End If

            Catch ex As Exception
                ' Failures that are not WebExceptions are not retried.
                sFailureDetail = ex.Message
                bStatus = False

            Finally
                ' Readers, streams and the response are closed whether the upload succeeded,
                ' failed or retried; each retry call closes its own objects in its own Finally.
                If sentrstream IsNot Nothing Then
                    sentrstream.Close()
                    sentrstream.Dispose()
                    sentrstream = Nothing
                End If

                If readstrm IsNot Nothing Then
                    readstrm.Close()
                    readstrm.Dispose()
                    readstrm = Nothing
                End If

                If reqStream IsNot Nothing Then
                    reqStream.Close()
                    reqStream.Dispose()
                    reqStream = Nothing
                End If

                If httpres IsNot Nothing Then
                    httpres.Close()
                    httpres = Nothing
                End If

                httpreq = Nothing
            End Try

            ' Failure is reported only by throwing, so a caller never gets False back from this
            ' method.
            If Not bStatus Then
                Throw New Exception(sFailureDetail)
            End If

            Return bStatus

        End Function

        ''' <summary>
        ''' Uploads metadata in pieces of up to 10485761 bytes, using one new GUID for all of them:
        ''' the first piece goes to the itg() URL, later pieces go to iti() URLs with their byte
        ''' offset, and the piece that brings the running total to totalFileSize goes to the ith()
        ''' URL, after which the loop stops. The stream is disposed here, so the caller must not use
        ''' it afterwards. When currentObjectType is True, ModernCollector.sz runs after the first
        ''' piece and again in Finally. It returns True on success; failures are logged and rethrown
        ''' as a new Exception with the same message.
        ''' </summary>
        Public Function UploadStreamInChunks(webTitleUrl As String, listName As String, metadata As System.IO.Stream, ByVal currentObjectType As Boolean, resource As SiteManagement.ResourceLinkRewriter, totalFileSize As Long) As Boolean
            Dim uploadSucceeded As Boolean = False
            Dim strServerUrl As String = [listName]

            Dim sFailureDetail As String = String.Empty
            Try
                Using proxy As New RemoteWebClient
                    Dim wcomponent As String = String.Empty
                    ' As in UploadStreamWithRetry, Basic, Ntlm and Negotiate get a cache entry
                    ' with their scheme name, here registered for webTitleUrl; other types take
                    ' the credentials directly.
                    Dim credcache As New CredentialCache()

                    If (_connection.WindowsAuthType = RequestManagement.WindowsAuthenticationType.Basic) Then
                        credcache.Add(New Uri(webTitleUrl), SharePointDefinition.ResourceStrings.А(), _connection.Credentials)
                        proxy.Credentials = credcache
                    ElseIf (_connection.WindowsAuthType = RequestManagement.WindowsAuthenticationType.Ntlm) Then
                        credcache.Add(New Uri(webTitleUrl), SharePointDefinition.ResourceStrings.ϊ(), _connection.Credentials)
                        proxy.Credentials = credcache
                    ElseIf (_connection.WindowsAuthType = RequestManagement.WindowsAuthenticationType.Negotiate) Then
                        credcache.Add(New Uri(webTitleUrl), SharePointDefinition.ResourceStrings.Л(), _connection.Credentials)
                        proxy.Credentials = credcache
                    Else
                        proxy.Credentials = _connection.Credentials
                    End If

                    ' Session check before the first piece, keyed on webTitleUrl rather than
                    ' listName.
                    If String.IsNullOrEmpty(_connection.SitesXml) OrElse _connection.IsSessionExpired Then
                        _connection.LoadSitesXml(webTitleUrl.TrimEnd("/"c))
                    End If

                    wcomponent = _connection.SitesXml
                    proxy.SiteConnection = _connection
                    proxy.Headers(SharePointDefinition.ResourceStrings.ite()) = wcomponent

                    proxy.BaseAddress = webTitleUrl

                    Dim baseUrl As String = String.Format(SharePointDefinition.ResourceStrings.itf(), webTitleUrl, strServerUrl)

                    Dim gourl As String = String.Empty
                    Dim bisfirst As Boolean = True

                    Dim strurl As String = baseUrl

                    ' One GUID identifies the whole upload, so every piece URL below carries the
                    ' same file id.
                    Dim ifileid As Guid = Guid.NewGuid()
                    Dim offset As Long = 0
                    ' Running total of bytes read; the last-piece branch needs it to match
                    ' totalFileSize exactly.
                    Dim iTotalReadLen As Int64 = 0

                    Dim istrcontent As System.IO.Stream = metadata

                    ' Using disposes metadata when the loop ends or throws, so ownership of the
                    ' caller's stream passes to this method.
                    Using (istrcontent)

                        ' VB array bounds are inclusive, so this buffer holds 10485761 bytes; Read
                        ' may return fewer, and each piece is copied into an array sized to
                        ' exactly the bytes read.
                        Dim byteBuffer(10485760) As Byte
                        Dim iRecordCount As Integer

                        Do
                            iRecordCount = istrcontent.Read(byteBuffer, 0, byteBuffer.Length)

                            iTotalReadLen += iRecordCount

                            ' The first read goes to the start URL even when it already covers the
                            ' whole file. Example: a 4000000-byte file fits in one read and is
                            ' sent here; the next Read returns 0, the total still equals
                            ' totalFileSize, and the final branch sends an empty piece at offset
                            ' 4000000.
                            If bisfirst Then
                                gourl = String.Format(SharePointDefinition.ResourceStrings.itg(), webTitleUrl, strServerUrl, ifileid)
                                ' With iRecordCount 0, as for an empty stream, the upper bound is
                                ' -1 and the array is empty, so an empty start request is still
                                ' sent and the loop then ends.
                                Dim firstChunk(iRecordCount - 1) As Byte
                                Array.Copy(byteBuffer, firstChunk, iRecordCount)
                                proxy.UploadData(gourl, firstChunk)
                                bisfirst = False

                                ' Called right after the start request and again from Finally, so
                                ' with currentObjectType True, sz runs twice on any path that got
                                ' past this point.
                                If currentObjectType Then
                                    resource.T6gC8Z.SiteConnection.ModernCollector.sz(resource.T6gC8Z, resource.EHXAcZ)
                                End If
                            ElseIf iTotalReadLen = totalFileSize Then

                                ' Example with totalFileSize 25000000 and full reads: the start
                                ' piece is 10485761 bytes, a middle piece follows at offset
                                ' 10485761, and the last 4028478 bytes go here at offset 20971522,
                                ' where the total reaches 25000000.
                                strurl = String.Format(SharePointDefinition.ResourceStrings.ith(), webTitleUrl, strServerUrl, ifileid, offset)

                                Dim lastChunk(0 To iRecordCount - 1) As Byte
                                Array.Copy(byteBuffer, lastChunk, lastChunk.Length)

                                ' Repeated before each later piece, so a session that expires
                                ' during a long upload is reloaded before the next request.
                                If String.IsNullOrEmpty(_connection.SitesXml) OrElse _connection.IsSessionExpired Then
                                    _connection.LoadSitesXml(webTitleUrl.TrimEnd("/"c))
                                End If

                                wcomponent = _connection.SitesXml
                                proxy.SiteConnection = _connection

                                proxy.Headers(SharePointDefinition.ResourceStrings.ite()) = wcomponent
                                proxy.UploadData(strurl, lastChunk)
                                ' The loop stops here as soon as the total matches; otherwise it
                                ' ends when Read returns 0.
                                Exit Do
                            Else
                                ' Middle pieces carry the offset of their first byte, which equals
                                ' the sum of all earlier piece lengths.
                                strurl = String.Format(SharePointDefinition.ResourceStrings.iti(), webTitleUrl, strServerUrl, ifileid, offset)

                                If String.IsNullOrEmpty(_connection.SitesXml) OrElse _connection.IsSessionExpired Then
                                    _connection.LoadSitesXml(webTitleUrl.TrimEnd("/"c))
                                End If

                                wcomponent = _connection.SitesXml
                                proxy.SiteConnection = _connection
                                proxy.Headers(SharePointDefinition.ResourceStrings.ite()) = wcomponent
                                Dim midChunk(iRecordCount - 1) As Byte
                                Array.Copy(byteBuffer, midChunk, iRecordCount)
                                proxy.UploadData(strurl, midChunk)
                            End If

                            ' offset is advanced after every send, so on the next pass it names
                            ' the first byte of the next piece.
                            offset += iRecordCount

                        Loop While iRecordCount > 0

                    End Using

                End Using

                uploadSucceeded = True

            Catch Ex As Exception
                ' The log entry is written before the message is kept for the rethrow below.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.itj(), "", Ex.Message)
                uploadSucceeded = False
                sFailureDetail = Ex.Message
            Finally
                If currentObjectType Then
                    resource.T6gC8Z.SiteConnection.ModernCollector.sz(resource.T6gC8Z, resource.EHXAcZ)
                End If
            End Try

            ' A caught failure with a non-empty message is rethrown; one with an empty message
            ' makes the method return False instead.
            If Not String.IsNullOrEmpty(sFailureDetail) Then
                Throw New Exception(sFailureDetail)
            End If

            Return uploadSucceeded
        End Function


        ''' <summary>
        ''' Fetches XML from webTitleUrl plus the isy() suffix, sent with the connection's
        ''' credentials and cookies, and returns the value of the first node matching the itc()
        ''' XPath with listName filled in. It returns String.Empty when nothing matches or on any
        ''' error, which is logged; the Finally block closes the response even after the early
        ''' Return.
        ''' </summary>
        Public Function SelectXPathValue(ByVal webTitleUrl As String, ByVal listName As String) As String
            Dim requestUrl As String = webTitleUrl + SharePointDefinition.ResourceStrings.isy()
            Dim request As HttpWebRequest = Nothing
            Dim httpres As HttpWebResponse = Nothing

            Try
                request = DirectCast(HttpWebRequest.Create(requestUrl), HttpWebRequest)
                request.Method = SharePointDefinition.ResourceStrings.ψ()
                request.Credentials = _connection.Credentials
                request.CookieContainer = _connection.CookieJar
                httpres = DirectCast(request.GetResponse(), HttpWebResponse)

                Using httpResponseStream As New StreamReader(httpres.GetResponseStream())
                    Dim XPathDoc As New XPathDocument(httpResponseStream)
                    Dim navigator As XPathNavigator = XPathDoc.CreateNavigator
                    Dim nsManager As New XmlNamespaceManager(navigator.NameTable)

                    ' Three prefixes are bound before the expression is compiled, and SetContext
                    ' hands this manager to the expression so its prefixes resolve during Select.
                    nsManager.AddNamespace(SharePointDefinition.ResourceStrings.isz(), SharePointDefinition.ResourceStrings.ita())
                    nsManager.AddNamespace(SharePointDefinition.ResourceStrings.ekx(), SharePointDefinition.ResourceStrings.itb())
                    nsManager.AddNamespace(SharePointDefinition.ResourceStrings.µт(), SharePointDefinition.ResourceStrings.Җ())
                    Dim expression As XPathExpression = navigator.Compile(String.Format(SharePointDefinition.ResourceStrings.itc(), listName))
                    expression.SetContext(nsManager)
                    Dim xpathnode As XPathNodeIterator = navigator.Select(expression)

                    If (xpathnode.MoveNext()) Then
                        Return xpathnode.Current.Value
                    End If
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.itd(), ex.Message)
            Finally
                If httpres IsNot Nothing Then
                    httpres.Close()
                    httpres = Nothing
                End If

                request = Nothing
            End Try

            Return String.Empty

        End Function


        ''' <summary>
        ''' Looks up location details for weburl, writes them to stFileName and returns an error
        ''' text that is String.Empty on success. It needs a non-empty result from
        ''' ModernCollector.lWW7xZ for listContext, builds the request from it, loads the reply with
        ''' LoadXmlDocument and lets ResolveServerDetails pick the entry for weburl. Both helpers
        ''' report through errorDetail, which is what is returned.
        ''' </summary>
        Public Function FetchLocationDetails(weburl As String, listContext As SiteManagement.ListDefinition, ByRef stFileName As String) As String
            Dim errorDetail As String = String.Empty

            Try

                Dim sLocale As String = _connection.ModernCollector.lWW7xZ(listContext)

                ' Without that value no request is made: the µө() message is returned and
                ' stFileName is cleared.
                If String.IsNullOrEmpty(sLocale) Then
                    errorDetail = SharePointDefinition.ResourceStrings.µө()
                    stFileName = ""
                    Return errorDetail
                End If

                ' The query part is isw() + weburl + isx() + sLocale, placed into isv() after the
                ' service base URL.
                Dim strurl As String = String.Format(SharePointDefinition.ResourceStrings.isv(), SharePointConnection.BuildServiceUrl("", SharePointConnection.ManagementType.GeoLocation), SharePointDefinition.ResourceStrings.isw() + weburl + SharePointDefinition.ResourceStrings.isx() + sLocale)
                Dim doc As XmlDocument = LoadXmlDocument(strurl, errorDetail)

                If doc Is Nothing Then
                    stFileName = ""
                Else
                    ' When ResolveServerDetails catches an exception, stFileName becomes Nothing
                    ' and errorDetail holds the exception message.
                    stFileName = ResolveServerDetails(doc, weburl, errorDetail)
                End If

            Catch ex As Exception
                errorDetail = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.isu(), ex.Message)
            End Try

            Return errorDetail
        End Function

        ''' <summary>
        ''' Works like FetchLocationDetails but takes its lookup key from eweburl: the text after
        ''' the first fzv() is cleaned and split on commas, and parts 0 and 1 go into the iss()
        ''' request URL. stFileName gets the text from ExtractNodeValues, with skDashLine choosing
        ''' which child node is read; the return is error text, String.Empty on success.
        ''' </summary>
        Public Function FetchLocationByKey(eweburl As String, listContext As SiteManagement.ListDefinition, ByRef stFileName As String, skDashLine As Boolean) As String
            Dim errorDetail As String = String.Empty

            Try
                ' If fzv() is absent, IndexOf gives -1 and Substring(0) keeps the whole string.
                eweburl = eweburl.Substring(eweburl.IndexOf(SharePointDefinition.ResourceStrings.fzv()) + 1)
                eweburl = eweburl.Replace(SharePointDefinition.ResourceStrings.Π(), SharePointDefinition.ResourceStrings.eod())
                eweburl = eweburl.Replace(SharePointDefinition.ResourceStrings.gab(), "")
                ' At least two comma-separated parts are needed; with fewer, reading keyParts(1)
                ' throws and the message is returned as errorDetail.
                Dim keyParts As String() = eweburl.Split(","c)
                Dim sLocale As String = _connection.ModernCollector.lWW7xZ(listContext)

                If String.IsNullOrEmpty(sLocale) Then
                    errorDetail = SharePointDefinition.ResourceStrings.µө()
                    stFileName = ""
                    Return errorDetail
                End If

                Dim requestUrl As String = String.Format(SharePointDefinition.ResourceStrings.iss(), SharePointConnection.BuildServiceUrl("", SharePointConnection.ManagementType.GeoLocation), keyParts(1), keyParts(0) + SharePointDefinition.ResourceStrings.ist() + sLocale)
                Dim doc As XmlDocument = LoadXmlDocument(requestUrl, errorDetail)

                If doc Is Nothing Then
                    stFileName = ""
                Else
                    stFileName = ExtractNodeValues(doc, skDashLine)
                End If

            Catch ex As Exception
                errorDetail = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.isu(), ex.Message)
            End Try

            Return errorDetail
        End Function

        ''' <summary>
        ''' Loads XML from strurl with the process's default credentials, also set on the proxy, not
        ''' with the connection's credentials. It returns Nothing on any failure with the message in
        ''' sErrorDetail; on success sErrorDetail is String.Empty because it is cleared first.
        ''' </summary>
        Private Function LoadXmlDocument(strurl As String, ByRef sErrorDetail As String) As XmlDocument
            Dim doc As XmlDocument = Nothing

            Try
                sErrorDetail = String.Empty
                Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strurl), HttpWebRequest)
                req.UseDefaultCredentials = True
                req.Proxy.Credentials = CredentialCache.DefaultCredentials
                Using res As HttpWebResponse = DirectCast(req.GetResponse, System.Net.HttpWebResponse)
                    doc = New XmlDocument()
                    doc.Load(res.GetResponseStream)
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.µӨ(), ex.Message)
                sErrorDetail = ex.Message
            End Try

            Return doc
        End Function

        ''' <summary>
        ''' Formats one fdy() entry for every node matched by µұ(), reading the µә() child when
        ''' getCompleteSiteDetail is True and µҸ() otherwise, and returns them concatenated. The
        ''' one-node and many-node branches give the same text a single loop would; no nodes gives
        ''' String.Empty. A matched node without the child throws, which is logged and makes the
        ''' whole result String.Empty.
        ''' </summary>
        Private Function ExtractNodeValues(xDoc As XmlDocument, ByVal getCompleteSiteDetail As Boolean) As String
            Try
                Dim builder As New System.Text.StringBuilder
                Dim ns As New XmlNamespaceManager(xDoc.NameTable)
                ns.AddNamespace(SharePointDefinition.ResourceStrings.µү(), SharePointDefinition.ResourceStrings.µҰ())

                Dim nodes As XmlNodeList = xDoc.SelectNodes(SharePointDefinition.ResourceStrings.µұ(), ns)
                If nodes.Count = 1 Then

                    If getCompleteSiteDetail Then
                        builder.AppendFormat(SharePointDefinition.ResourceStrings.fdy(), nodes(0).SelectSingleNode(SharePointDefinition.ResourceStrings.µә(), ns).InnerText)
                    Else
                        builder.AppendFormat(SharePointDefinition.ResourceStrings.fdy(), nodes(0).SelectSingleNode(SharePointDefinition.ResourceStrings.µҸ(), ns).InnerText)
                    End If

                    Return builder.ToString

                ElseIf nodes.Count > 1 Then

                    For Each node As XmlNode In nodes
                        If getCompleteSiteDetail Then
                            builder.AppendFormat(SharePointDefinition.ResourceStrings.fdy(), node.SelectSingleNode(SharePointDefinition.ResourceStrings.µә(), ns).InnerText)
                        Else
                            builder.AppendFormat(SharePointDefinition.ResourceStrings.fdy(), node.SelectSingleNode(SharePointDefinition.ResourceStrings.µҸ(), ns).InnerText)
                        End If
                    Next

                    Return builder.ToString

                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.µӘ(), ex.Message)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Picks one node matched by µұ() and formats its µҳ() and µҲ() children into hux() after
        ''' huy(). A single node is used without comparing it to weburl; among several, the first
        ''' node whose µҸ() text equals weburl, or whose µҹ() text equals weburl or the part of
        ''' weburl before the first comma, wins, using trimmed text and ignoring case. osdom is
        ''' cleared on success and set to µҺ() when nothing matches, to µһ() when there are no
        ''' nodes, or to the exception message.
        ''' </summary>
        Private Function ResolveServerDetails(xDoc As XmlDocument, weburl As String, ByRef osdom As String) As String
            Try
                osdom = String.Empty
                Dim ns As New XmlNamespaceManager(xDoc.NameTable)

                ns.AddNamespace(SharePointDefinition.ResourceStrings.µү(), SharePointDefinition.ResourceStrings.µҰ())
                Dim nodes As XmlNodeList = xDoc.SelectNodes(SharePointDefinition.ResourceStrings.µұ(), ns)

                If nodes.Count = 1 Then
                    Dim servername As String = nodes(0).SelectSingleNode(SharePointDefinition.ResourceStrings.µҲ(), ns).InnerText
                    Dim stsdom As String = nodes(0).SelectSingleNode(SharePointDefinition.ResourceStrings.µҳ(), ns).InnerText

                    Return String.Format(SharePointDefinition.ResourceStrings.hux(), SharePointDefinition.ResourceStrings.huy(), stsdom, servername)
                ElseIf nodes.Count > 1 Then
                    For Each node As XmlNode In nodes
                        Dim suser As String = node.SelectSingleNode(SharePointDefinition.ResourceStrings.µҸ(), ns).InnerText
                        Dim sdomain As String = node.SelectSingleNode(SharePointDefinition.ResourceStrings.µҹ(), ns).InnerText
                        ' The three tests run node by node, so an earlier node matching any test
                        ' wins over a later exact match. Example: for weburl a,b a node whose µҹ()
                        ' text is a matches only through the third test.
                        If String.Equals(suser.Trim(), weburl.Trim(), System.StringComparison.InvariantCultureIgnoreCase) Then
                            Dim servername As String = node.SelectSingleNode(SharePointDefinition.ResourceStrings.µҲ(), ns).InnerText
                            Dim stsdom As String = node.SelectSingleNode(SharePointDefinition.ResourceStrings.µҳ(), ns).InnerText

                            Return String.Format(SharePointDefinition.ResourceStrings.hux(), SharePointDefinition.ResourceStrings.huy(), stsdom, servername)
                        ElseIf String.Equals(sdomain.Trim(), weburl.Trim(), System.StringComparison.InvariantCultureIgnoreCase) Then
                            Dim servername As String = node.SelectSingleNode(SharePointDefinition.ResourceStrings.µҲ(), ns).InnerText
                            Dim stsdom As String = node.SelectSingleNode(SharePointDefinition.ResourceStrings.µҳ(), ns).InnerText

                            Return String.Format(SharePointDefinition.ResourceStrings.hux(), SharePointDefinition.ResourceStrings.huy(), stsdom, servername)
                        ElseIf String.Equals(sdomain.Trim(), weburl.Split(","c)(0).Trim(), System.StringComparison.InvariantCultureIgnoreCase) Then
                            Dim servername As String = node.SelectSingleNode(SharePointDefinition.ResourceStrings.µҲ(), ns).InnerText
                            Dim stsdom As String = node.SelectSingleNode(SharePointDefinition.ResourceStrings.µҳ(), ns).InnerText

                            Return String.Format(SharePointDefinition.ResourceStrings.hux(), SharePointDefinition.ResourceStrings.huy(), stsdom, servername)
                        End If
                    Next

                    osdom = SharePointDefinition.ResourceStrings.µҺ()
                    Return String.Empty
                Else
                    osdom = SharePointDefinition.ResourceStrings.µһ()
                    Return String.Empty
                End If
            Catch ex As Exception
                ' After an exception the function ends without a Return, so the caller receives
                ' Nothing.
                osdom = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.µӘ(), ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Runs a search for the collector given to the second constructor; results arrive through
        ''' that collector's OnCollect, not as a return value.
        ''' </summary>
        Public Sub ExecuteSearch()
            RunSearch(_resultCollector)
        End Sub

        ''' <summary>
        ''' Reads list items from the µҢ() URL built from collector.Url and passes them to
        ''' collector.OnCollect, after first sending the fixed items from AddDefaultItems. Default
        ''' items are sent only once the request has returned a response. No path returns a value,
        ''' so callers get Nothing; errors are logged.
        ''' </summary>
        Friend Function CollectListItems(collector As ItemCollector) As Object
            Dim httpres As HttpWebResponse = Nothing
            Dim sstream As Stream = Nothing
            Dim req As HttpWebRequest = Nothing

            Try
                Dim xUri As String = String.Format(SharePointDefinition.ResourceStrings.µҢ(), collector.Url)
                req = DirectCast(WebRequest.Create(xUri), HttpWebRequest)
                req.Credentials = _connection.Credentials
                req.Method = SharePointDefinition.ResourceStrings.ψ()
                ' 18000 ms is 18 seconds, far shorter than the 30-minute upload timeouts.
                req.Timeout = 18000
                httpres = DirectCast(req.GetResponse, System.Net.HttpWebResponse)
                AddDefaultItems(collector)

                Dim responseDoc As New XmlDocument()
                sstream = httpres.GetResponseStream()

                If sstream IsNot Nothing Then
                    responseDoc.Load(sstream)
                    Dim xnodelst As XmlNodeList = responseDoc.GetElementsByTagName(SharePointDefinition.ResourceStrings.µң())

                    ' Only the first element with the µң() tag is walked, and each of its children
                    ' needs at least 13 child nodes because indexes 6, 8 and 12 are read. If no
                    ' such element exists, Item(0) is Nothing and the loop throws; that is logged
                    ' after the default items were already sent.
                    For Each itemNode As XmlNode In xnodelst.Item(0)
                        Dim value8 As String = itemNode.ChildNodes(8).InnerText
                        Dim value12 As String = itemNode.ChildNodes(12).InnerText
                        Dim value6 As String = itemNode.ChildNodes(6).InnerText
                        ' The values go in the order of child 12, child 6, child 8.
                        collector.OnCollect(New SearchQueries.SimpleResultItem(value12, value6, value8))
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.µҮ(), ex.Message)
            Finally
                If (sstream IsNot Nothing) Then
                    sstream.Close()
                    sstream.Dispose()
                    sstream = Nothing
                End If
                If (httpres IsNot Nothing) Then
                    httpres.Close()
                    httpres = Nothing
                End If
                req = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Sends 14 fixed key/value pairs to the collector, each with an empty middle field. They
        ''' are gathered in a dictionary first, so a duplicate key makes Add throw before any item
        ''' is sent; the error is logged and nothing from this method reaches the collector.
        ''' </summary>
        Private Sub AddDefaultItems(collector As ItemCollector)
            Try
                Dim defaultItems As New Dictionary(Of String, String)
                defaultItems.Add(SharePointDefinition.ResourceStrings.µы(), SharePointDefinition.ResourceStrings.µь())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µэ(), SharePointDefinition.ResourceStrings.µю())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µя(), SharePointDefinition.ResourceStrings.µё())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µђ(), SharePointDefinition.ResourceStrings.µѓ())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µє(), SharePointDefinition.ResourceStrings.µѕ())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µі(), SharePointDefinition.ResourceStrings.µї())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µј(), SharePointDefinition.ResourceStrings.µљ())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µњ(), SharePointDefinition.ResourceStrings.µћ())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µќ(), SharePointDefinition.ResourceStrings.µў())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µџ(), SharePointDefinition.ResourceStrings.µҐ())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µґ(), SharePointDefinition.ResourceStrings.µҒ())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µғ(), SharePointDefinition.ResourceStrings.µҖ())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µҗ(), SharePointDefinition.ResourceStrings.µҚ())
                defaultItems.Add(SharePointDefinition.ResourceStrings.µқ(), SharePointDefinition.ResourceStrings.µҜ())
                For Each kvp As KeyValuePair(Of String, String) In defaultItems
                    collector.OnCollect(New SearchQueries.SimpleResultItem(kvp.Key, String.Empty, kvp.Value))
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.µҝ(), ex.Message)
            End Try
        End Sub

        Private Sub RunSearch(searchCollector As SearchQueries.IResultCollector)
            Try
                ' BuildSearchQuery runs before jaw is read, and jaw's text becomes the request URL
                ' in ExecuteQuery.
                searchCollector.SearchQuery.BuildSearchQuery()
                ExecuteQuery(searchCollector.SearchQuery.jaw.ToString())
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.igx(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Sends the query URL with the connection's credentials, loads the whole reply as XML and
        ''' hands it to ParseSearchResults unless the connection reports IsCollectionBusy; in that
        ''' case the reply is dropped and a log entry is written.
        ''' </summary>
        Private Sub ExecuteQuery(strQuery As String)
            Dim httpreq As HttpWebRequest = Nothing
            Dim httpres As HttpWebResponse = Nothing
            Dim resstream As Stream = Nothing

            Try
                httpreq = DirectCast(WebRequest.Create(strQuery), HttpWebRequest)
                httpreq.Credentials = _connection.Credentials
                httpreq.Method = SharePointDefinition.ResourceStrings.ψ()
                _connection.ApplyAuthentication(httpreq)

                httpres = DirectCast(httpreq.GetResponse(), HttpWebResponse)
                Dim xmlDoc As New XmlDocument()
                resstream = httpres.GetResponseStream()

                xmlDoc.Load(resstream)

                If Not _connection.IsCollectionBusy Then
                    ParseSearchResults(xmlDoc)
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.µщ(), SharePointDefinition.ResourceStrings.µъ())
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.µщ(), ex.Message)
            Finally
                If (resstream IsNot Nothing) Then
                    resstream.Close()
                    resstream.Dispose()
                    resstream = Nothing
                End If

                If httpres IsNot Nothing Then
                    httpres.Close()
                    httpres = Nothing
                End If

                httpreq = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Reads the total and the result rows from a search reply and sends a FileInfo for every
        ''' row to _resultCollector. The first µф() text is stored in SearchQuery.jau and parsed
        ''' into _totalResults; the first µф() and µч() nodes must exist, or the exception ends
        ''' parsing before any row is sent. IsCollectionBusy is checked before each row, so a busy
        ''' connection stops delivery partway. No path returns a value.
        ''' </summary>
        Private Function ParseSearchResults(xDoc As XmlDocument) As Object
            Try
                Dim ns As New XmlNamespaceManager(xDoc.NameTable)

                ns.AddNamespace(SharePointDefinition.ResourceStrings.µт(), SharePointDefinition.ResourceStrings.Җ())
                Dim nodes As XmlNodeList = xDoc.SelectNodes(SharePointDefinition.ResourceStrings.µу(), ns)
                Dim nodes1 As XmlNodeList = xDoc.SelectNodes(SharePointDefinition.ResourceStrings.µф(), ns)
                _resultCollector.SearchQuery.jau = nodes1.Item(0).InnerText
                ' TryParse sets _totalResults to 0 when the text is not a number, replacing the
                ' starting value of 1.
                Long.TryParse(nodes1.Item(0).InnerText, _totalResults)
                Dim ttlResults As XmlNodeList = xDoc.SelectNodes(SharePointDefinition.ResourceStrings.µч(), ns)
                Dim oTotalResults As String = ttlResults.Item(0).InnerText

                For Each node As XmlElement In nodes
                    Dim URl As String = String.Empty
                    Dim sTitle As String = String.Empty
                    Dim sAuthor As String = String.Empty
                    Dim dtcreated As DateTime = DateTime.MinValue
                    Dim dtmodified As DateTime = DateTime.MinValue

                    If (_connection.IsCollectionBusy) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µо(), SharePointDefinition.ResourceStrings.µц(), SharePointDefinition.ResourceStrings.jxi())
                        Exit For
                    End If

                    ' Each property element holds a name in child 0 and a value in child 1. The
                    ' name is lowercased before matching, so a Case key containing uppercase
                    ' letters never matches; names that match no key are ignored, leaving empty
                    ' strings and DateTime.MinValue.
                    For Each ipnode As XmlElement In node.ChildNodes
                        Select Case ipnode.ChildNodes(0).InnerText.ToLower()
                            Case SharePointDefinition.ResourceStrings.gcj()
                                URl = ipnode.ChildNodes(1).InnerText
                            Case SharePointDefinition.ResourceStrings.gzt()
                                sTitle = ipnode.ChildNodes(1).InnerText
                            Case SharePointDefinition.ResourceStrings.gce()
                                dtcreated = ParseDate(ipnode.ChildNodes(1).InnerText)
                            Case SharePointDefinition.ResourceStrings.gcd()
                                dtmodified = ParseDate(ipnode.ChildNodes(1).InnerText)
                            Case SharePointDefinition.ResourceStrings.µш()
                                sAuthor = ipnode.ChildNodes(1).InnerText
                        End Select
                    Next

                    Dim mySearchResultItem As New SearchQueries.FileInfo(sTitle, URl, dtmodified, dtcreated, sAuthor)

                    ' Tag is set only for titles containing ggp(), and then holds the title up to
                    ' the last Ψ().
                    If sTitle.Contains(SharePointDefinition.ResourceStrings.ggp()) Then
                        mySearchResultItem.Tag = sTitle.Substring(0, sTitle.LastIndexOf(SharePointDefinition.ResourceStrings.Ψ()))
                    End If

                    ' Every row from this reply carries the same total just parsed above.
                    mySearchResultItem.Count = _totalResults
                    _resultCollector.OnCollect(mySearchResultItem)
                Next

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µо(), SharePointDefinition.ResourceStrings.µц(), ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Converts the first space-separated token of rawDate with Convert.ToDateTime under the
        ''' current culture, so anything after the first space, such as a time part, is dropped.
        ''' Empty or unreadable text gives DateTime.MinValue, and so does Nothing, since
        ''' Convert.ToDateTime returns MinValue for a null string. Both failure kinds are logged,
        ''' not thrown.
        ''' </summary>
        Private Function ParseDate(rawDate As String) As DateTime
            Dim date1 As DateTime = DateTime.MinValue
            Dim dtDefault As DateTime
            Try
                Dim rwa() As String = rawDate.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

                If rwa.Length > 0 Then
                    rawDate = rwa(0)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µо(), SharePointDefinition.ResourceStrings.µп(), SharePointDefinition.ResourceStrings.µр(), dtDefault, ex.Message)
            End Try

            Try
                date1 = Convert.ToDateTime(rawDate)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µо(), SharePointDefinition.ResourceStrings.µп(), SharePointDefinition.ResourceStrings.µс(), dtDefault, ex.Message)
            End Try

            Return date1
        End Function

        ''' <summary>
        ''' Resolves the references encoded in value into item text and fills WebIds, ListIds and
        ''' ItemIds. value is split on eod() and read in groups of three parts: item id, filter
        ''' value, list key. Each group is resolved against listContext directly or through a site
        ''' found via the sub-site map. The result is the formatted text of every item found,
        ''' without leading semicolons; on error the text gathered so far is returned and
        ''' sFailureDetail holds the message.
        ''' </summary>
        Public Function BuildTargetList(dialogUrl As String, myManagement As SharePointConnection, value As String, listContext As SiteManagement.ListDefinition, ByRef sFailureDetail As String) As String
            Dim builder As New System.Text.StringBuilder
            sFailureDetail = String.Empty
            _webIds = String.Empty
            _listIds = String.Empty
            _itemIds = String.Empty
            Dim partCount As Integer
            Dim valueParts As String()
            Dim iCounter As Integer
            Dim itemId As String
            Dim listKey As String
            Dim field As SiteManagement.FieldDefinition
            Dim item As SiteManagement.ItemNode
            Dim objectType As RequestManagement.RemoteObjectType
            Dim result As Object
            Dim matchingUrls As IEnumerable(Of String)
            Dim web As SiteManagement.SharePointWeb
            Dim webField As SiteManagement.FieldDefinition
            Dim webItem As SiteManagement.ItemNode
            Dim siteList As SiteManagement.ListDefinition
            Dim siteField As SiteManagement.FieldDefinition
            Dim siteItem As SiteManagement.ItemNode

            Try
                ' Empty parts are removed, so repeated separators do not shift the groups.
                valueParts = value.Split(New String() {SharePointDefinition.ResourceStrings.eod()}, System.StringSplitOptions.RemoveEmptyEntries)
                partCount = valueParts.Count

                ' With fewer than three parts there is no complete group: the result is
                ' String.Empty and the id lists stay empty.
                If partCount >= 3 Then
                    ' The sub-site map is loaded at most once per instance while it stays filled:
                    ' once it has entries or a load pass has finished, later calls reuse it.
                    If _siteMap.Count = 0 And Not _siteMapLoaded Then
                        LoadSubSites(dialogUrl, myManagement.Credentials)
                    End If

                    ' Groups start at index 1 and step by 3, so parts i-1, i and i+1 form one
                    ' group. Example: 6 parts give i = 1 and i = 4. With 5 parts, i = 4 reads part
                    ' 5, which does not exist; the exception stops processing and the first
                    ' group's results are kept.
                    iCounter = 1
                    While iCounter < partCount
                        Dim filterValue As String

                        ' filterValue starts two characters after Τ(), while listKey and itemId
                        ' start one after it. If Τ() is absent, IndexOf gives -1, so filterValue
                        ' loses its first character and the other two keep theirs.
                        filterValue = valueParts(iCounter).Substring(valueParts(iCounter).IndexOf(SharePointDefinition.ResourceStrings.Τ()) + 2)
                        filterValue = filterValue.Replace(SharePointDefinition.ResourceStrings.fit(), "")
                        listKey = valueParts(iCounter + 1).Substring(valueParts(iCounter + 1).IndexOf(SharePointDefinition.ResourceStrings.Τ()) + 1)
                        ' listKey ends before the last fes(), so the list-key part must contain
                        ' fes() or Substring throws.
                        listKey = listKey.Substring(0, listKey.LastIndexOf(SharePointDefinition.ResourceStrings.fes())).Replace(SharePointDefinition.ResourceStrings.fit(), "")
                        itemId = valueParts(iCounter - 1).Substring(valueParts(iCounter - 1).IndexOf(SharePointDefinition.ResourceStrings.Τ()) + 1)

                        ' With filter µй() the group is resolved in listContext itself, without
                        ' any site lookup.
                        If String.Equals(SharePointDefinition.ResourceStrings.µй(), filterValue) Then
                            ' Web and list ids are appended before the item is searched for, so an
                            ' item that is not found leaves the three id lists with different
                            ' lengths. Each entry is prefixed with env(), so a non-empty list
                            ' begins with that separator.
                            _webIds = _webIds + SharePointDefinition.ResourceStrings.env() + listContext.Context._serverPath
                            _listIds = _listIds + SharePointDefinition.ResourceStrings.env() + listContext.ListTitle
                            field = listContext.Fields(SharePointDefinition.ResourceStrings.ebn())
                            item = listContext.FindItemByField(field, itemId)
                            If item IsNot Nothing Then
                                _itemIds = _itemIds + SharePointDefinition.ResourceStrings.env() + item.jiy
                                builder.AppendFormat(SharePointDefinition.ResourceStrings.µк(), item.jjb)
                            End If
                        Else
                            ' Map keys whose value equals filterValue are candidate site URLs; the
                            ' first one is used, and when there is none the dialog URL is used
                            ' instead.
                            matchingUrls = From urlValue In _siteMap
                                           Where urlValue.Value.Equals(filterValue)
                                           Select urlValue.Key
                            If (matchingUrls.Count = 0) Then
                                result = myManagement.LegacyCollector.ajt(dialogUrl, objectType)
                            Else
                                result = myManagement.LegacyCollector.ajt(matchingUrls.First(), objectType)
                            End If

                            ' objectType is read as it stands after the ajt call; anything other
                            ' than Web appends µл() to the result and adds no ids.
                            If objectType = RequestManagement.RemoteObjectType.Web Then
                                web = DirectCast(result, SiteManagement.SharePointWeb)

                                _webIds = _webIds + SharePointDefinition.ResourceStrings.env() + web._serverPath

                                ' An empty list key resolves the item in listContext while
                                ' recording the web found above; otherwise the list is fetched
                                ' from that web by listKey and skipped without error when it is
                                ' not found.
                                If String.IsNullOrEmpty(listKey) Then
                                    _listIds = _listIds + SharePointDefinition.ResourceStrings.env() + listContext.ListTitle

                                    webField = listContext.Fields(SharePointDefinition.ResourceStrings.ebn())
                                    webItem = listContext.FindItemByField(webField, itemId)

                                    If webItem IsNot Nothing Then
                                        _itemIds = _itemIds + SharePointDefinition.ResourceStrings.env() + webItem.jiy
                                        builder.AppendFormat(SharePointDefinition.ResourceStrings.µк(), webItem.jjb)
                                    End If
                                Else
                                    siteList = web.GetSiteCollectionById(listKey)

                                    If siteList IsNot Nothing Then
                                        _listIds = _listIds + SharePointDefinition.ResourceStrings.env() + siteList.ListTitle

                                        siteField = siteList.Fields(SharePointDefinition.ResourceStrings.ebn())
                                        siteItem = siteList.FindItemByField(siteField, itemId)

                                        If siteItem IsNot Nothing Then
                                            _itemIds = _itemIds + SharePointDefinition.ResourceStrings.env() + siteItem.jiy
                                            builder.AppendFormat(SharePointDefinition.ResourceStrings.µк(), siteItem.jjb)
                                        End If
                                    End If
                                End If
                            Else
                                builder.AppendFormat(SharePointDefinition.ResourceStrings.µл())
                            End If
                        End If
                        iCounter += 3
                    End While
                End If
            Catch ex As Exception
                sFailureDetail = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µм(), SharePointDefinition.ResourceStrings.µн(), ex.Message)
            End Try
            ' TrimStart removes only leading semicolons from the item text; the id lists are not
            ' trimmed.
            Return builder.ToString.TrimStart(";"c)
        End Function

        ''' <summary>
        ''' Fills _siteMap by walking sub-sites from webTitleUrl. Every µж() element in the µе()
        ''' reply yields one pair, taken from the last child of its last child: the first µг() text
        ''' as key and the first µд() text as value. Every key from this reply is then visited
        ''' recursively as a URL, and keys already in the map are not overwritten. An error in any
        ''' call is logged and ends only that call, keeping what was added so far.
        ''' </summary>
        Private Sub LoadSubSites(webTitleUrl As String, oCredentials As NetworkCredential)
            Dim subSites As New Dictionary(Of String, String)

            Try

                Dim webHTTPRequest As HttpWebRequest = DirectCast(HttpWebRequest.Create(String.Format(SharePointDefinition.ResourceStrings.µе(), webTitleUrl)), HttpWebRequest)
                webHTTPRequest.Credentials = _connection.Credentials
                webHTTPRequest.Method = SharePointDefinition.ResourceStrings.ψ()
                _connection.ApplyAuthentication(webHTTPRequest)
                Dim xmlDoc As New XmlDocument()
                Using WebHTTPResponse As HttpWebResponse = DirectCast(webHTTPRequest.GetResponse, System.Net.HttpWebResponse)
                    xmlDoc.Load(WebHTTPResponse.GetResponseStream())
                End Using
                Dim nodes As XmlNodeList = xmlDoc.GetElementsByTagName(SharePointDefinition.ResourceStrings.µж())

                For Each nde As XmlNode In nodes
                    Dim childRoot As XmlNodeList = nde.ChildNodes
                    ' The entry's fields are read from the last child of its last child node, so
                    ' the reply must keep that nesting.
                    Dim lastChildRoot As XmlNode = childRoot.Item(childRoot.Count - 1).LastChild
                    Dim usernames As IEnumerable(Of String) = From element As XmlElement In lastChildRoot
                                                              Where element.Name.Equals(SharePointDefinition.ResourceStrings.µд())
                                                              Select element.InnerText
                    Dim ids As IEnumerable(Of String) = From element As XmlElement In lastChildRoot
                                                        Where element.Name.Equals(SharePointDefinition.ResourceStrings.µг())
                                                        Select element.InnerText
                    ' ids.First() throws for an entry without a µг() element, and subSites.Add
                    ' throws when one reply repeats a key; either ends this call before any
                    ' recursion.
                    If Not _siteMap.ContainsKey(ids.First()) Then
                        _siteMap.Add(ids.First(), usernames.First())
                    End If
                    subSites.Add(ids.First(), usernames.First())
                Next

                For Each kvp As KeyValuePair(Of String, String) In subSites
                    LoadSubSites(kvp.Key, oCredentials)
                Next

                ' Nested calls set this as well, so it becomes True as soon as any call in the
                ' walk completes.
                _siteMapLoaded = True

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.µз(), SharePointDefinition.ResourceStrings.µи(), ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Web ids from the last BuildTargetList call, each prefixed with env().
        ''' </summary>
        Public ReadOnly Property WebIds As String
            Get
                Return _webIds
            End Get
        End Property

        ''' <summary>
        ''' List ids from the last BuildTargetList call, each prefixed with env().
        ''' </summary>
        Public ReadOnly Property ListIds As String
            Get
                Return _listIds
            End Get
        End Property

        ''' <summary>
        ''' Item ids from the last BuildTargetList call, each prefixed with env().
        ''' </summary>
        Public ReadOnly Property ItemIds As String
            Get
                Return _itemIds
            End Get
        End Property

    End Class
End Namespace
