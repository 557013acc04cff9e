' Wraps a server's remote-procedure endpoints for document work: author.dll posts for upload,
' download, check-in, metadata and versions, shtml.dll posts for version and URL lookups, and
' owssvr.dll GET queries that return XML rows. Public and Friend methods build a parameter
' fragment for their command and hand it to an overload of MakePost or MakeHtmlPost. That overload
' adds the method name and server version, sends the request, and stores the decoded reply or
' error text in responseText, which callers then parse with the meta_info list parsers or
' ExtractHtmlString. GetVersion should run first so that later posts carry the server's own
' version string. Calls on one instance must not overlap, because they all share responseText.
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web
Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.Shell
Imports Pelvera.Windows.Application.System

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    ''' <summary>
    ''' Holds the state for one HttpRequestManager: its credentials, the last reply, the server
    ''' version and a cache of boolean field names. A method that fails at the transport or server
    ''' level logs the error and then, depending on the method, either returns False or throws an
    ''' Exception whose message is responseText.
    ''' </summary>
    Public Class RpcRequestManager
        ''' <summary>
        ''' The one output channel for every request method. It holds the decoded reply body on
        ''' success, or the server's msg= text or the exception message on failure. Throwing callers
        ''' use it as the exception message, and RetrieveCollection and FrontPageException read
        ''' whatever the latest request left here.
        ''' </summary>
        Private responseText As String
        ''' <summary>
        ''' Dotted version text set by GetVersion. Until it is set, MakePost sends a fixed fallback
        ''' after the colon in the method parameter, and MakeHtmlPost sends nothing there.
        ''' </summary>
        Private serverVersion As String
        ''' <summary>
        ''' Status of the most recent WebException caught in MakeHtmlPost. GetVersion returns it
        ''' when its post fails, so it stays Success when that failure was not a WebException and
        ''' none happened earlier.
        ''' </summary>
        Private lastStatus As WebExceptionStatus = WebExceptionStatus.Success
        ''' <summary>
        ''' Parsed server version. AllowFormFields reads its Family, and while it is Nothing every
        ''' reply is decoded with AllowFormFields True.
        ''' </summary>
        Private versionInfo As SPVersion
        Private requestFlag As Boolean = False
        ''' <summary>
        ''' Read once from the manager in the constructor and used by most request builders. The
        ''' CookedWebClient downloads and FetchLocationBasedDefaults read requestManager.Credentials
        ''' at call time instead.
        ''' </summary>
        Private networkCredentials As ICredentials
        Private requestManager As HttpRequestManager
        Private cookieJar As CookieContainer = New CookieContainer()
        Private authCookieJar As CookieContainer = New CookieContainer()
        Private contentTypeKey As String = "ContentType"
        ''' <summary>
        ''' Names of XML attributes typed as boolean. It is filled from the first s:AttributeType
        ''' schema seen and then reused for every later XML result on this instance.
        ''' </summary>
        Private booleanFields As List(Of String) = New List(Of String)()
        ''' <summary>
        ''' Raw body of the last successful MakeUrlRpcPost. A failed call leaves the previous body
        ''' here, so callers read it only after checking the Boolean result.
        ''' </summary>
        Private urlRpcResponse As String = String.Empty
        Private versionMetadata As Dictionary(Of String, Hashtable) = Nothing
        Private Shared lockObject As Object = New Object()

        Private Enum YesNoOption
            Yes
            No
        End Enum

        ''' <summary>
        ''' Only code in the same assembly can create an instance. The credentials are taken from
        ''' the manager here and are not assigned again anywhere in the class.
        ''' </summary>
        Friend Sub New(ByVal manager As HttpRequestManager)
            requestManager = manager
            networkCredentials = requestManager.Credentials
        End Sub

        ''' <summary>
        ''' Sends getDocsMetaInfo for one URL and parses the reply's meta_info list into a
        ''' Hashtable. Returns the vti_contenttypeorder value, with its type prefix already stripped
        ''' by the parser, or an empty string when the property is absent. A server msg= error or a
        ''' transport failure becomes an Exception carrying responseText.
        ''' </summary>
        Public Function GetContentTypeOrder(ByVal siteUrl As String, ByVal url As String) As String
            Dim htmlMetadataInfo As Hashtable
            Dim requestText As StringBuilder = New StringBuilder()
            ' url_list takes a bracketed list, so a single encoded URL is sent as a one-element
            ' list.
            requestText.AppendFormat("&url_list=[{0}]", HttpRequestManager.UrlEncode(url))

            Dim result As Boolean
            ' The Boolean last argument selects the buffered MakePost overload. With no content
            ' stream, no HEAD pre-authentication is sent and the captured credentials go on the
            ' request.
            result = MakePost(siteUrl, "getDocsMetaInfo", requestText.ToString(), Nothing, True)
            If Not result Then Throw New Exception(responseText)
            htmlMetadataInfo = New Hashtable()
            GetMetadataValues(responseText, htmlMetadataInfo)

            result = htmlMetadataInfo.ContainsKey("vti_contenttypeorder")
            If result Then
                Return CStr(htmlMetadataInfo("vti_contenttypeorder"))
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Replaces metaTable with a fresh table filled from the getDocsMetaInfo reply. Returns
        ''' True only when more than one property was parsed, so a reply with a single entry counts
        ''' as no metadata. Server errors are thrown rather than returned.
        ''' </summary>
        Friend Function GetDocumentMetaInfo(ByVal siteUrl As String, ByVal relativeUrl As String, ByRef metaTable As Hashtable) As Boolean
            Dim requestText As StringBuilder = New StringBuilder()
            requestText.AppendFormat("&url_list=[{0}]", HttpRequestManager.UrlEncode(relativeUrl))

            If Not MakePost(siteUrl, "getDocsMetaInfo", requestText.ToString(), Nothing, True) Then Throw New Exception(responseText)
            metaTable = New Hashtable()
            GetMetadataValues(responseText, metaTable)
            Return metaTable.Count > 1
        End Function

        ''' <summary>
        ''' Issues the remove documents command for one URL. It returns True on success and
        ''' otherwise throws with the server's message, so it never returns False.
        ''' </summary>
        Friend Function RemoveDocuments(ByVal siteUrl As String, ByVal relativeUrl As String) As Boolean
            Dim requestText As StringBuilder = New StringBuilder()
            requestText.AppendFormat("&url_list=[{0}]", HttpRequestManager.UrlEncode(relativeUrl))

            If Not MakePost(siteUrl, "remove documents", requestText.ToString(), Nothing, True) Then Throw New Exception(responseText)
            Return True
        End Function

        ''' <summary>
        ''' Uploads with overwrite and folder creation, without keeping the file checked out.
        ''' fileVersion and filesize get "-1" when the reply lacks them, and errors are logged
        ''' and give False rather than being thrown.
        ''' </summary>
        Public Function UploadDocument(ByVal siteUrl As String, ByVal fileUrl As String, ByVal contentStream As Stream, ByVal comment As String, ByVal metadata As NameValueCollection, ByRef fileVersion As String, ByRef filesize As String, ByVal allowWriteStreamBuffering As Boolean) As Boolean
            Dim result As Boolean = True
            Dim requestText As StringBuilder
            Dim metadataParameters As NameValueCollection
            Dim metaText As String

            Try
                requestText = New StringBuilder()
                ' put_option overwrite,createdir is sent so that an existing file is replaced and
                ' missing folders are created. The comment is URL-encoded because the whole body
                ' is a form-encoded string.
                requestText.AppendFormat("&put_option={0}&keep_checked_out={1}&comment={2}", "overwrite,createdir", "false", HttpRequestManager.UrlEncode(comment))
                ' The document parameter opens a bracket that is closed after the meta_info block,
                ' giving document=[document_name=name;meta_info=[...]].
                requestText.AppendFormat("&document=[document_name={0}", HttpRequestManager.UrlEncode(fileUrl))

                ' CreateMetadataPut always returns a non-empty block because it appends the author
                ' and modifier entries, so the separating semicolon is added on every call.
                metaText = CreateMetadataPut(metadata)
                If Not metaText = "" Then
                    metaText = ";" & metaText
                End If
                requestText.Append(metaText & "]")

                ' With allowWriteStreamBuffering False and a stream present, MakePost first sends
                ' a HEAD request to authenticate. It then declares ContentLength as the header
                ' bytes plus contentStream.Length, so contentStream must be seekable and
                ' positioned at its start.
                If Not MakePost(siteUrl, "put document", requestText.ToString(), contentStream, allowWriteStreamBuffering) Then Throw New Exception(responseText)

                metadataParameters = New NameValueCollection()
                ' GetMetadataValues replaces metadataParameters with a new collection of the
                ' returned properties, each value already stripped of its type prefix.
                GetMetadataValues(responseText, metadataParameters)

                ' AllKeys is checked because the indexer returns Nothing for a missing key. The -1
                ' sentinel lets callers tell an absent version from a real one.
                If Array.IndexOf(Of String)(metadataParameters.AllKeys, "vti_sourcecontrolversion") <> -1 Then
                    fileVersion = metadataParameters("vti_sourcecontrolversion")
                Else
                    fileVersion = "-1"
                End If

                If Array.IndexOf(Of String)(metadataParameters.AllKeys, "vti_filesize") <> -1 Then
                    filesize = metadataParameters("vti_filesize")
                Else
                    filesize = "-1"
                End If

                metadataParameters.Clear()
                metadataParameters = Nothing
            Catch ex As Exception
                ' Every failure ends here, including the Exception thrown for a server msg= reply.
                ' It is logged and turned into False, and if the failure came before they were
                ' set, fileVersion and filesize keep the values the caller passed in.
                result = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcrequestManager", "UploadDocument", ex.Message)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Sends the same put document request as UploadDocument, but throws on errors and merges
        ''' the reply's properties into the caller's collection through ExtractingCollection. That
        ''' parser overwrites the keys it finds, keeps all other keys, and leaves each value with
        ''' its type prefix, which is why the version is trimmed below.
        ''' </summary>
        Friend Function UploadDoc(ByVal siteUrl As String, ByVal fileUrl As String, ByVal contentStream As Stream, ByVal comment As String, ByRef metadata As NameValueCollection, ByRef fileVersion As String, ByVal allowWriteStreamBuffering As Boolean) As Boolean
            Dim requestText As StringBuilder = New StringBuilder()
            Dim result As Boolean = True
            Dim metaText As String
            requestText.AppendFormat("&put_option={0}&keep_checked_out={1}&comment={2}", "overwrite,createdir", "false", HttpRequestManager.UrlEncode(comment))
            requestText.AppendFormat("&document=[document_name={0}", HttpRequestManager.UrlEncode(fileUrl))
            metaText = CreateMetadataPut(metadata)
            If Not metaText = "" Then
                metaText = ";" & metaText
            End If
            requestText.Append(metaText & "]")
            If Not MakePost(siteUrl, "put document", requestText.ToString(), contentStream, allowWriteStreamBuffering) Then Throw New Exception(responseText)
            ExtractingCollection(responseText, metadata)
            If Array.IndexOf(Of String)(metadata.AllKeys, "vti_sourcecontrolversion") <> -1 Then
                fileVersion = metadata("vti_sourcecontrolversion")
                ' ExtractingCollection keeps values in the form of two letters, a bar and the
                ' text. When the third character is the bar, the first three characters are
                ' dropped, so SR|2.0 becomes 2.0.
                If fileVersion.Chars(2) = "|"c Then
                    fileVersion = fileVersion.Substring(3)
                End If
            Else
                fileVersion = "-1"
            End If
            Return result
        End Function

        ''' <summary>
        ''' Fetches one document, or one version of it, with the get document command and copies the
        ''' file bytes into contentStream. The reply is an HTML block describing the document
        ''' followed by the raw bytes, and the MakePost overload chosen here splits the two.
        ''' </summary>
        Friend Function DownloadVersionContent(ByVal siteUrl As String, ByVal fileUrl As String, ByRef metadata As NameValueCollection, ByRef contentStream As Stream, ByRef fileVersion As String) As Boolean
            Dim requestText As StringBuilder = New StringBuilder()
            Dim result As Boolean
            Dim metaText As String = ""
            result = True
            requestText.AppendFormat("&document_name={0}", HttpRequestManager.UrlEncode(fileUrl))
            ' A fileVersion of -1 requests the current document. Any other value is sent as
            ' doc_version with a V prefix, so 3 becomes &doc_version=V3.
            requestText.AppendFormat("&get_option={0}{1}", "none", IIf(fileVersion = "-1", "", "&doc_version=V" & fileVersion))
            ' A Stream and a String as the last two arguments resolve to the byte-by-byte MakePost
            ' overload. It returns the decoded header text through metaText and fills
            ' contentStream with the remaining bytes, rewound to position 0.
            If Not MakePost(siteUrl, "get document", requestText.ToString(), contentStream, metaText) Then Throw New Exception(responseText)
            ' The parsed properties replace the caller's metadata collection, because
            ' GetMetadataValues creates a new one through its ByRef parameter.
            GetMetadataValues(responseText, metadata)
            ' A reply without vti_sourcecontrolversion is reported as False with fileVersion -1,
            ' even though the content has already been written to contentStream.
            If Array.IndexOf(Of String)(metadata.AllKeys, "vti_sourcecontrolversion") <> -1 Then
                fileVersion = metadata("vti_sourcecontrolversion")
            Else
                fileVersion = "-1"
                result = False
            End If
            Return result
        End Function

        Friend Function DownloadVersionContent(ByVal siteUrl As String, ByVal fileUrl As String) As Boolean
            Dim result As Boolean
            Return result
        End Function

        ''' <summary>
        ''' Downloads fileUrl with a plain GET through CookedWebClient, using the manager's current
        ''' credentials and configuration, and streams the body into writer. Returns False only when
        ''' an exception is raised, which is logged with the URL. A Nothing writer still opens and
        ''' closes the download and returns True.
        ''' </summary>
        Friend Function DownloadVersionContent(ByVal fileUrl As String, ByVal writer As BinaryWriter) As Boolean
            Dim inputStream As Stream = Nothing
            Dim webClient As CookedWebClient = Nothing
            Try
                Dim bufferArray() As Byte
                Dim readedBytes As Integer
                webClient = New CookedWebClient()
                webClient.Credentials = requestManager.Credentials
                webClient.RequestManager = requestManager
                inputStream = webClient.OpenRead(fileUrl)

                If writer IsNot Nothing Then
                    ' VB array bounds are inclusive, so New Byte(4096) holds 4097 bytes. Read may
                    ' return fewer bytes than that, and only readedBytes bytes are written on each
                    ' pass.
                    bufferArray = New Byte(4096) {}
                    readedBytes = inputStream.Read(bufferArray, 0, bufferArray.Length)

                    While readedBytes > 0
                        writer.Write(bufferArray, 0, readedBytes)
                        ' Flushing after each block moves the data through to the writer's
                        ' underlying stream as it arrives, instead of holding it in the writer.
                        writer.Flush()
                        Array.Clear(bufferArray, 0, bufferArray.Length)
                        readedBytes = inputStream.Read(bufferArray, 0, bufferArray.Length)
                    End While
                End If
                Return True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcrequestManager", "DownloadVersionContent", ex.Message, fileUrl)
                Return False
            Finally
                ' The Finally block closes the network stream and disposes the client on both the
                ' success path and the failure path.
                If inputStream IsNot Nothing Then
                    inputStream.Close()
                End If
                If webClient IsNot Nothing Then
                    webClient.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Performs the same GET as the writer overload but collects the body in a new
        ''' MemoryStream, rewound to 0 so the caller reads from the start. On failure the error is
        ''' logged and the same MemoryStream is still returned, holding whatever was copied before
        ''' the exception.
        ''' </summary>
        Friend Function DownloadVersionContentEx(ByVal fileUrl As String) As Stream
            Dim outputStream As Stream
            Dim inputStream As Stream = Nothing
            outputStream = New MemoryStream()
            Try
                Dim webClient As CookedWebClient
                Dim bufferArray() As Byte
                Dim readedBytes As Integer
                webClient = New CookedWebClient()
                webClient.Credentials = requestManager.Credentials
                webClient.RequestManager = requestManager
                inputStream = webClient.OpenRead(fileUrl)

                If outputStream IsNot Nothing Then
                    bufferArray = New Byte(4096) {}
                    readedBytes = inputStream.Read(bufferArray, 0, bufferArray.Length)

                    While readedBytes > 0
                        outputStream.Write(bufferArray, 0, readedBytes)
                        outputStream.Flush()
                        Array.Clear(bufferArray, 0, bufferArray.Length)
                        readedBytes = inputStream.Read(bufferArray, 0, bufferArray.Length)
                    End While
                    outputStream.Position = 0
                End If
                Return outputStream
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcrequestManager", "DownloadVersionContent", ex.Message, fileUrl)
            Finally
                If inputStream IsNot Nothing Then
                    inputStream.Close()
                End If
            End Try
            Return outputStream
        End Function

        ''' <summary>
        ''' Sends the same get document request as the Stream overload. Here a BinaryWriter as the
        ''' fourth argument selects the writer MakePost overload, which writes the bytes after the
        ''' HTML header to contentStream, flushes after every block and rewinds nothing.
        ''' </summary>
        Friend Function DownloadVersionContent(ByVal siteUrl As String, ByVal fileUrl As String, ByRef metadata As NameValueCollection, ByVal contentStream As BinaryWriter, ByRef fileVersion As String) As Boolean
            Dim requestText As StringBuilder = New StringBuilder()
            Dim result As Boolean
            Dim metaText As String = ""
            result = True
            requestText.AppendFormat("&document_name={0}", HttpRequestManager.UrlEncode(fileUrl))
            requestText.AppendFormat("&get_option={0}{1}", "none", IIf(fileVersion = "-1", "", "&doc_version=V" & fileVersion))
            If Not MakePost(siteUrl, "get document", requestText.ToString(), contentStream, metaText) Then Throw New Exception(responseText)
            GetMetadataValues(responseText, metadata)
            If Array.IndexOf(Of String)(metadata.AllKeys, "vti_sourcecontrolversion") <> -1 Then
                fileVersion = metadata("vti_sourcecontrolversion")
            Else
                fileVersion = "-1"
                result = False
            End If
            Return result
        End Function

        ''' <summary>
        ''' Downloads fileUrl directly rather than through an RPC command. MakePost(fileUrl, writer)
        ''' sends a GET with a credential cache built for the URL's host and streams the body into
        ''' contentStream. Returns True, or throws with responseText when that call fails.
        ''' </summary>
        Friend Function DownloadVersionContentrpc(ByVal fileUrl As String, ByVal contentStream As BinaryWriter) As Boolean
            Dim result As Boolean
            Dim metaText As String = ""
            result = True
            If Not MakePost(fileUrl, contentStream) Then Throw New Exception(responseText)
            Return result
        End Function

        ''' <summary>
        ''' Stream overload: MakePost fills contentStream and rewinds it. That overload returns its
        ''' Boolean inside an Object, and Not converts it back through late binding.
        ''' </summary>
        Friend Function DownloadVersionContentrpc(ByVal fileUrl As String, ByRef contentStream As Stream) As Boolean
            Dim result As Boolean = True
            If Not MakePost(fileUrl, contentStream) Then Throw New Exception(responseText)
            Return result
        End Function

        ''' <summary>
        ''' Uploads a document whose bytes come straight from another server's open response, such
        ''' as one returned by GetServerResponse, without buffering them locally. contentLength must
        ''' be the source size as numeric text, because it is added to the header length to form the
        ''' declared ContentLength. The put options and the meta_info block are the same as in
        ''' UploadDocument.
        ''' </summary>
        Friend Function UploadDocumentFromResponse(ByVal siteUrl As String, ByVal fileUrl As String, ByVal metadata As NameValueCollection, ByVal comment As String, ByVal contentLength As String, ByVal sourceResponse As HttpWebResponse) As Boolean
            Dim requestText As StringBuilder
            Dim result As Boolean = True
            requestText = New StringBuilder()
            Dim metaText As String = ""
            requestText.AppendFormat("&put_option={0}&keep_checked_out={1}&comment={2}", "overwrite,createdir", "false", HttpRequestManager.UrlEncode(comment))
            requestText.AppendFormat("&document=[document_name={0}", HttpRequestManager.UrlEncode(fileUrl))
            metaText = CreateMetadataPut(metadata)
            If Not metaText = "" Then
                metaText = ";" & metaText
            End If
            requestText.Append(metaText & "]")
            ' A String and an HttpWebResponse as the last two arguments select the streaming
            ' MakePost overload. That overload always sends a HEAD pre-authentication first and
            ' disposes the source response stream after copying it.
            If Not MakePost(siteUrl, "put document", requestText.ToString(), contentLength, sourceResponse) Then Throw New Exception(responseText)
            Return result
        End Function

        ''' <summary>
        ''' Moves oldFileUrl to newFileUrl with the move document command. The request sends
        ''' rename_option=findbacklinks and put_option=edit with an empty url_list. Returns True on
        ''' success and throws on any failure.
        ''' </summary>
        Friend Function RenameDocument(ByVal siteUrl As String, ByVal oldFileUrl As String, ByVal newFileUrl As String) As Boolean
            Dim requestText As StringBuilder
            requestText = New StringBuilder()
            ' Both URLs here are encoded with HttpUtility.UrlEncode, while most other builders in
            ' the class use HttpRequestManager.UrlEncode.
            requestText.AppendFormat("&oldUrl=" & HttpUtility.UrlEncode(oldFileUrl) & "&newUrl=" & HttpUtility.UrlEncode(newFileUrl) & "&url_list=[]&rename_option=findbacklinks&put_option=edit")

            If Not MakePost(siteUrl, "move document", requestText.ToString(), Nothing, True) Then Throw New Exception(responseText)
            Return True
        End Function

        ''' <summary>
        ''' Writes metadata to an existing document with set document meta-info and reports the
        ''' version and size the server returns, or -1 for either when it is absent. The reply lists
        ''' its properties under a meta_info marker inside a p element, so GetMetadataValuesEx reads
        ''' it instead of GetMetadataValues.
        ''' </summary>
        Friend Function SaveMetadata(ByVal siteUrl As String, ByVal urlOnly As String, ByVal metadata As NameValueCollection, ByRef fileVersion As String, ByRef filesize As String) As Boolean
            Dim requestText As StringBuilder = New StringBuilder()
            requestText.AppendFormat("&document_name={0}&{1}", HttpRequestManager.UrlEncode(urlOnly), BuildMetaParams(metadata))
            Dim metadataParameters As NameValueCollection

            Dim result As Boolean
            result = MakePost(siteUrl, "set document meta-info", requestText.ToString(), Nothing, True)
            If Not result Then Throw New Exception(responseText)
            metadataParameters = New NameValueCollection()
            GetMetadataValuesEx(responseText, metadataParameters)
            If Array.IndexOf(Of String)(metadataParameters.AllKeys, "vti_sourcecontrolversion") <> -1 Then
                fileVersion = metadataParameters("vti_sourcecontrolversion")
            Else
                fileVersion = "-1"
            End If

            If Array.IndexOf(Of String)(metadataParameters.AllKeys, "vti_filesize") <> -1 Then
                filesize = metadataParameters("vti_filesize")
            Else
                filesize = "-1"
            End If

            metadataParameters.Clear()
            metadataParameters = Nothing

            Return True
        End Function

        ''' <summary>
        ''' Parses the meta_info list in whatever the last request left in responseText, accepting
        ''' the marker inside either a p element or a list item. Unlike GetMetadataValues, it keeps
        ''' the last value for a repeated name, turns literal backslash-r-backslash-n in S-flagged
        ''' values into line breaks, and does not shorten T-flagged values. Returns an empty
        ''' collection when there is no marker or no list item.
        ''' </summary>
        Friend Function RetrieveCollection() As NameValueCollection
            Dim intIndex, nameLength As Integer
            Dim strSecondPart As String
            Dim tableList As NameValueCollection
            Dim strFirstPart As String
            Dim outputString As String = responseText
            tableList = New NameValueCollection()
            strFirstPart = "<p>meta_info="
            strSecondPart = "<li>meta_info="
            Dim nextIndex As Integer
            Dim metadataName, flag, metadataValue As String
            Dim lengthIncrement As Integer = 0

            intIndex = outputString.IndexOf(strFirstPart)
            If intIndex = -1 Then
                intIndex = outputString.IndexOf(strSecondPart)
                If intIndex = -1 Then Return tableList
                lengthIncrement = strSecondPart.Length
            Else
                lengthIncrement = strFirstPart.Length
            End If
            ' Skips past the marker so that the search for the first list item starts inside the
            ' meta_info list.
            outputString = outputString.Substring(intIndex + lengthIncrement)
            If outputString.IndexOf(vbCrLf & "<li") = -1 Then
                Return tableList
            Else
                ' Starting one character before the first CRLF-plus-li and then taking from index
                ' 1 leaves text that begins exactly at that CRLF. The end is cut just before the
                ' last CRLF-plus-closing-ul. What remains alternates name items and value items,
                ' each written as CRLF, an li tag and the text.
                outputString = outputString.Substring(outputString.IndexOf(vbCrLf & "<li") - 1)
                outputString = outputString.Substring(1, outputString.LastIndexOf(vbCrLf & "</ul>") - 1)

                While outputString <> ""
                    Try
                        ' Searching from index 2 skips the CRLF that opens the current name item
                        ' and finds the CRLF that opens its value item.
                        intIndex = outputString.IndexOf(vbCrLf & "<li", 2)
                        If -1 = intIndex Then Exit While
                        nextIndex = intIndex + 2
                        ' Six is the CRLF plus the four characters of the li tag, so the name is
                        ' everything between that prefix and the value item. For CRLF, li,
                        ' vti_filesize, CRLF, li, the name is vti_filesize.
                        nameLength = intIndex - 6
                        metadataName = String.Empty
                        flag = String.Empty
                        metadataValue = String.Empty
                        If intIndex >= 0 And nextIndex >= 0 And nameLength >= 0 And nameLength <= outputString.Length Then
                            'get metadata name
                            metadataName = outputString.Substring(6, nameLength)
                            metadataName = HttpUtility.HtmlDecode(metadataName)
                            'get next metadata string
                            outputString = outputString.Substring(nextIndex)
                            ' After the name item and the CRLF that follows it are dropped, the
                            ' text begins with the value's li tag. The next CRLF-plus-li marks
                            ' where the value ends.
                            intIndex = outputString.IndexOf(vbCrLf & "<li")
                            ' When no further item follows, this value is the last one. It ends at
                            ' a CRLF-plus-closing-ul if one remains; otherwise it runs to the end
                            ' of the text, with a leading li tag removed if present.
                            If -1 = intIndex Then
                                intIndex = outputString.IndexOf(vbCrLf & "</ul>")
                                If -1 = intIndex Then
                                    If outputString.StartsWith("<li>") Then
                                        metadataValue = outputString.Substring(4)
                                    Else
                                        metadataValue = outputString
                                    End If
                                Else
                                    metadataValue = outputString.Substring(4, intIndex - 4)
                                End If
                                outputString = ""
                            Else
                                ' Four skips the li tag. The text is then moved to the CRLF that
                                ' opens the next name item.
                                metadataValue = outputString.Substring(4, intIndex - 4)
                                outputString = outputString.Substring(intIndex)
                            End If

                            If Not String.IsNullOrEmpty(metadataValue) Then
                                flag = metadataValue.Substring(0, 1)
                                If metadataValue.Length > 2 AndAlso metadataValue.ToString().Chars(2) = "|"c Then
                                    metadataValue = HttpUtility.HtmlDecode(metadataValue.Substring(3))
                                End If
                            End If

                            If flag = "S" Then
                                ' In S-flagged values, each literal four-character sequence of
                                ' backslash, r, backslash, n becomes a real CRLF.
                                metadataValue = metadataValue.Replace("\r\n", vbCrLf)
                            End If

                            ' Set overwrites any existing value, so a name repeated in the list
                            ' keeps its last value.
                            tableList.[Set](metadataName.Trim(), metadataValue.Trim())
                        End If
                    Catch ex As Exception
                        ' A malformed item is logged, and parsing continues with the remaining
                        ' text.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetCurrentResultCollection", ex.Message)
                    End Try
                End While
                Return tableList
            End If
        End Function

        ''' <summary>
        ''' Checks the document out, sending force=0 and timeout=0. Returns True or throws with the
        ''' server's message.
        ''' </summary>
        Friend Function CheckoutDocument(ByVal siteUrl As String, ByVal relativeUrl As String) As Boolean
            Dim requestText As StringBuilder = New StringBuilder()
            requestText.AppendFormat("&document_name={0}&force=0&timeout=0", HttpRequestManager.UrlEncode(relativeUrl))

            If Not MakePost(siteUrl, "checkout document", requestText.ToString(), Nothing, True) Then Throw New Exception(responseText)
            Return True
        End Function

        ''' <summary>
        ''' Checks the document in with the given comment and keep_checked_out=false. Returns True
        ''' or throws with the server's message.
        ''' </summary>
        Friend Function CheckinDocument(ByVal siteUrl As String, ByVal url As String, ByVal comments As String) As Boolean
            Dim requestText As StringBuilder = New StringBuilder()
            requestText.AppendFormat("&document_name={0}&comment={1}&keep_checked_out=false", HttpRequestManager.UrlEncode(url), HttpRequestManager.UrlEncode(comments))
            If Not MakePost(siteUrl, "checkin document", requestText.ToString(), Nothing, True) Then Throw New Exception(responseText)
            Return True
        End Function

        ''' <summary>
        ''' Undoes a checkout with the uncheckout document command, sending force=true. Returns True
        ''' or throws.
        ''' </summary>
        Friend Function UndoCheckOutDocument(ByVal siteUrl As String, ByVal relativeUrl As String) As Boolean
            Dim requestText As StringBuilder = New StringBuilder()
            requestText.AppendFormat("&document_name={0}&force=true", HttpRequestManager.UrlEncode(relativeUrl))

            If Not MakePost(siteUrl, "uncheckout document", requestText.ToString(), Nothing, True) Then Throw New Exception(responseText)
            Return True
        End Function

        ''' <summary>
        ''' Creates the folder at relativeUrl with the create url-directory command. Any msg= reply
        ''' from the server is thrown as an Exception.
        ''' </summary>
        Friend Function NewFolder(ByVal siteUrl As String, ByVal relativeUrl As String) As Boolean
            Dim requestText As StringBuilder = New StringBuilder()
            requestText.AppendFormat("&url={0}", HttpRequestManager.UrlEncode(relativeUrl))

            If Not MakePost(siteUrl, "create url-directory", requestText.ToString(), Nothing, True) Then Throw New Exception(responseText)
            Return True
        End Function

        ''' <summary>
        ''' Posts server version to the shtml.dll endpoint and builds an SPVersion from the major
        ''' ver, minor ver, phase ver and ver incr fields of the reply. On success it stores the
        ''' version for AllowFormFields and as the text sent with every later MakePost, then returns
        ''' Success. On failure it returns lastStatus and leaves collVersion unchanged.
        ''' </summary>
        Friend Function GetVersion(ByVal siteUrl As String, ByVal isSecure As Boolean, ByRef collVersion As SPVersion) As WebExceptionStatus
            Dim result As WebExceptionStatus = WebExceptionStatus.Success

            ' isSecure is passed through as allowWriteStreamBuffering, so when it is False,
            ' MakeHtmlPost sends a HEAD pre-authentication before the post.
            If MakeHtmlPost(siteUrl, "server version", "", isSecure) Then
                ' Integer.Parse throws on the empty string that ExtractHtmlString returns for a
                ' missing field, so a reply lacking any of the four fields raises a
                ' FormatException out of this method.
                versionInfo = New SPVersion(Integer.Parse(ExtractHtmlString(responseText, "major ver")), Integer.Parse(ExtractHtmlString(responseText, "minor ver")), Integer.Parse(ExtractHtmlString(responseText, "phase ver")), Integer.Parse(ExtractHtmlString(responseText, "ver incr")))
                collVersion = versionInfo
                serverVersion = versionInfo.ToString()
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetVersion", serverVersion.ToString())
                Return result
            Else
                result = lastStatus
                Return result
            End If
        End Function

        ''' <summary>
        ''' Decides from a plain GET of siteUrl. The result is True unless the page contains
        ''' "ULSFileName=" or "An unexpected error has occurred". On an HTTP error, it is True
        ''' unless the error page contains "[HttpException]:". Access denied counts as True, and any
        ''' other exception, or a web error without a response, as False.
        ''' </summary>
        Friend Function IsFrontPageEnabled(ByVal siteUrl As String) As Boolean
            Dim result As Boolean = False
            Dim httpWebReq As HttpWebRequest = Nothing
            Dim httpWebResp As HttpWebResponse = Nothing
            Dim webStream As StreamReader = Nothing
            Dim strURLResponse As String = String.Empty
            ' This is a plain GET of the site page, not an RPC call, so only the returned page
            ' text decides the result.
            httpWebReq = CType(WebRequest.Create(siteUrl), HttpWebRequest)
            httpWebReq.Credentials = networkCredentials
            httpWebReq.ServicePoint.Expect100Continue = True
            ' 1800000 milliseconds is 30 minutes, the timeout used by most requests in this class.
            httpWebReq.Timeout = 1800000
            Try
                strURLResponse = String.Empty
                requestManager.AssociateCredentialConfiguration(httpWebReq)
                httpWebResp = CType(httpWebReq.GetResponse(), HttpWebResponse)
                webStream = New StreamReader(httpWebResp.GetResponseStream())
                strURLResponse = webStream.ReadToEnd()
                ' With True, the three-argument ExtractHtmlString searches for ULSFileName= and
                ' returns non-empty text for any match, so only emptiness matters here.
                If String.IsNullOrEmpty(ExtractHtmlString(strURLResponse, "ULSFileName", True)) Then
                    If String.IsNullOrEmpty(ExtractHtmlString(strURLResponse, "An unexpected error has occurred", False)) Then
                        result = True
                    Else
                        result = False
                    End If
                Else
                    result = False
                End If
            Catch ex As UnauthorizedAccessException
                result = True
                strURLResponse = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetSharePointType", siteUrl, ex.Message)
            Catch ex As WebException
                ' A protocol error such as 401 or 500 arrives here with the server's error page in
                ' ex.Response. The page text is read and checked for the marker.
                httpWebResp = CType(ex.Response, HttpWebResponse)
                If httpWebResp IsNot Nothing Then
                    webStream = New StreamReader(httpWebResp.GetResponseStream())
                    strURLResponse = webStream.ReadToEnd()
                    If String.IsNullOrEmpty(ExtractHtmlString(strURLResponse, "[HttpException]:", False)) Then
                        result = True
                    Else
                        result = False
                    End If
                End If
            Catch ex As Exception
                result = False
                strURLResponse = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetSharePointType", siteUrl, ex.Message)
            Finally
                ' Closes the reader and the response, including a response taken from a
                ' WebException.
                If webStream IsNot Nothing Then
                    webStream.Close()
                End If
                If httpWebResp IsNot Nothing Then
                    httpWebResp.Close()
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Splits a full page URL into the address of the web that contains it and the file path
        ''' relative to that web, using the url to web url command on the shtml.dll endpoint. For a
        ''' path of /sites/a/Docs/x.docx and a reply with webUrl=/sites/a and fileUrl=Docs/x.docx,
        ''' webUrl becomes the scheme and host of pageUrl plus /sites/a, and fileUrl becomes
        ''' Docs/x.docx.
        ''' </summary>
        Friend Sub ConvertUrlToWebUrlAndLeafName(ByVal siteUrl As String, ByVal pageUrl As String, ByRef webUrl As String, ByRef fileUrl As String)
            Dim requestText As StringBuilder
            ' The True argument is the dontEscape flag of this Uri constructor, so pageUrl is
            ' taken as already escaped.
            Dim relativeUrl As Uri = New Uri(pageUrl, True)
            requestText = New StringBuilder()
            requestText.AppendFormat("&url={0}&flags=0", HttpRequestManager.UrlEncode(relativeUrl.AbsolutePath))

            Dim strWebLink As String
            Dim ok As Boolean
            ' Buffering is requested, so no HEAD pre-authentication is sent before the post.
            ok = MakeHtmlPost(siteUrl, "url to web url", requestText.ToString(), True)
            If ok Then
                webUrl = relativeUrl.GetLeftPart(UriPartial.Authority)
                strWebLink = ExtractHtmlString(responseText, "webUrl")
                ' When the web is the root, strWebLink is a single slash. Only the scheme and host
                ' are kept, so webUrl does not end in a slash.
                If Not strWebLink = "/" Then
                    webUrl = webUrl & strWebLink
                End If
                fileUrl = HttpRequestManager.UnescapeDataString(ExtractHtmlString(responseText, "fileUrl"))
            Else
                ' Both outputs are cleared before the throw, so a caller that catches the
                ' exception finds empty strings rather than its earlier values.
                webUrl = ""
                fileUrl = ""
                Throw New Exception(responseText)
            End If
        End Sub

        ''' <summary>
        ''' Sends getDocsMetaInfo through a self-contained, hand-built request: ASCII bytes, no
        ''' version after the method name, and the Credentials property. Returns the raw reply
        ''' without checking it for a msg= error and without decoding it.
        ''' </summary>
        <Obsolete()>
        Friend Function ListVersDoc(ByVal siteUrl As String, ByVal doc_relative As String) As String
            Dim url As String = siteUrl & "/_vti_bin/_vti_aut/author.dll"
            Dim content() As Byte
            Dim precontent As ASCIIEncoding
            Dim index As Integer
            Dim params As String = "method=getDocsMetaInfo&service_name=/&url_list=[" & HttpUtility.UrlEncode(doc_relative) & "]" & vbLf
            precontent = New ASCIIEncoding()
            content = precontent.GetBytes(params)
            ' params.Length counts characters. With ASCII encoding that equals the byte count, so
            ' the 4096-byte chunking below writes every byte.
            Dim contentLength As Long = params.Length
            Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            request.ServicePoint.Expect100Continue = True
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.Headers.Add("X-Vermeer-Content-Type", "application/x-www-form-urlencoded")
            request.Credentials = Credentials
            Dim requestStream As Stream = request.GetRequestStream()

            index = 0
            While contentLength > 0
                If contentLength > 4096 Then
                    requestStream.Write(content, index, 4096)
                    contentLength -= 4096
                    index += 4096
                Else
                    requestStream.Write(content, index, Convert.ToInt32(contentLength))
                    Exit While
                End If
            End While

            requestStream.Close()
            Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
            Dim receiveStream As Stream = response.GetResponseStream()
            Dim sr As StreamReader = New StreamReader(receiveStream)
            Dim strResponse As String = sr.ReadToEnd()
            sr.Close()
            receiveStream.Close()
            Return strResponse
        End Function

        ''' <summary>
        ''' Returns the raw, decoded list versions reply for relativeUrl. GetMetadataForVersions and
        ''' GetMetadataForVersionsEx split it into one property table per version.
        ''' </summary>
        Friend Function ListVersions(ByVal siteUrl As String, ByVal relativeUrl As String) As String
            Dim requestText As StringBuilder = New StringBuilder()
            requestText.AppendFormat("&document_name={0}", HttpRequestManager.UrlEncode(relativeUrl))
            If Not MakePost(siteUrl, "list versions", requestText.ToString(), Nothing, True) Then Throw New Exception(responseText)
            Return responseText
        End Function

        ''' <summary>
        ''' Shared parser for one document entry. It finds the first list item that opens a
        ''' meta_info list and adds each name and value pair of that list to versionData. Returns
        ''' Nothing when the marker or the list items are missing, and a boxed True otherwise.
        ''' </summary>
        Friend Shared Function GetMetadataTable(ByVal docList As String, ByRef versionData As Hashtable) As Object
            Dim flag As String
            Dim startIndex As Integer
            Dim strFirstPart As String = "<li>meta_info="
            startIndex = docList.IndexOf(strFirstPart)
            Dim metadataName, metadataValue As String
            Dim length As Integer

            'no metadata information
            If -1 = startIndex Then
                Return Nothing
            Else
                'get metadata information
                docList = docList.Substring(startIndex + strFirstPart.Length)

                If docList.IndexOf(vbCrLf & "<li") = -1 Then
                    'There is no meta information.
                    Return Nothing
                Else
                    ' Uses the same framing as RetrieveCollection: the text is cut to begin at the
                    ' CRLF of the first item and to end before the last CRLF-plus-closing-ul.
                    docList = docList.Substring(docList.IndexOf(vbCrLf & "<li") - 1)
                    docList = docList.Substring(1, docList.LastIndexOf(vbCrLf & "</ul>") - 1)

                    While docList <> ""
                        Try
                            startIndex = docList.IndexOf(vbCrLf & "<li", 2)
                            If -1 = startIndex Then Exit While

                            'get metadata name
                            metadataName = docList.Substring(6, startIndex - 6)
                            metadataName = HttpUtility.HtmlDecode(metadataName.Trim())
                            'get next metadata string
                            docList = docList.Substring(startIndex + 2)
                            startIndex = docList.IndexOf(vbCrLf & "<li")

                            'get metadata value
                            If -1 = startIndex Then
                                'last one
                                startIndex = docList.IndexOf(vbCrLf & "</ul>")
                                If -1 = startIndex Then
                                    If docList.StartsWith("<li>") Then
                                        metadataValue = docList.Substring(4)
                                    Else
                                        metadataValue = docList
                                    End If
                                Else
                                    metadataValue = docList.Substring(4, startIndex - 4)
                                End If
                                docList = ""
                            Else
                                metadataValue = docList.Substring(4, startIndex - 4)
                                docList = docList.Substring(startIndex)
                            End If

                            If Not String.IsNullOrEmpty(metadataValue) Then
                                flag = metadataValue.Substring(0, 1)
                                If metadataValue.Length > 2 AndAlso metadataValue.ToString().Chars(2) = "|"c Then
                                    metadataValue = HttpUtility.HtmlDecode(metadataValue.Substring(3))
                                End If
                            End If

                            ' A T-flagged value loses its last six characters after its prefix is
                            ' removed. A 20-character value becomes 14 characters, and one shorter
                            ' than six becomes empty instead of throwing.
                            If flag = "T" Then
                                length = metadataValue.Length - 6
                                If length < 0 Then
                                    length = 0
                                End If
                                metadataValue = metadataValue.ToString().Substring(0, length)
                            End If

                            ' Unlike the indexer, Hashtable.Add throws for a name that is already
                            ' present. The catch below logs it, and the loop goes on with the next
                            ' pair because the text has already been advanced.
                            versionData.Add(metadataName.Trim(), metadataValue.Trim())
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetMetadataTable", ex.Message)
                        End Try
                    End While
                    Return True
                End If
            End If
        End Function

        ''' <summary>
        ''' True until GetVersion stores a version whose Family is 2 or more. It is passed to
        ''' HttpRequestManager.HtmlDecode for every RPC reply read as text.
        ''' </summary>
        Friend ReadOnly Property AllowFormFields As Boolean
            Get
                Return Not (versionInfo IsNot Nothing AndAlso versionInfo.Family >= 2)
            End Get
        End Property

        ''' <summary>
        ''' Returns the text left by the most recent request. After a failure, that is the server's
        ''' msg= text or the exception message.
        ''' </summary>
        Friend Function FrontPageException() As String
            Return responseText
        End Function

        ''' <summary>
        ''' Downloads the Forms/client_LocationBasedDefaults.html file under siteUrl and parses it
        ''' as XML into defaultsXml. Network errors propagate after the reader and the response are
        ''' closed, and malformed content makes LoadXml throw. FetchDefaults catches both cases.
        ''' </summary>
        Private Sub FetchLocationBasedDefaults(ByVal siteUrl As String, ByRef defaultsXml As XmlDocument)
            Dim reader As StreamReader = Nothing
            Dim request As WebRequest
            Dim response As WebResponse = Nothing
            Dim responseStream As Stream = Nothing
            Dim strResponse As String = String.Empty

            request = WebRequest.Create(siteUrl & "/Forms/client_LocationBasedDefaults.html")
            request.Credentials = requestManager.Credentials
            requestManager.AssociateCredentialConfiguration(CType(request, HttpWebRequest))
            'Timeout need to set to highvalue
            request.Timeout = 1800000
            Try
                response = request.GetResponse()
                responseStream = response.GetResponseStream()

                reader = New StreamReader(responseStream)
                strResponse = reader.ReadToEnd()
            Finally
                If reader IsNot Nothing Then
                    reader.Close()
                End If
                If response IsNot Nothing Then
                    response.Close()
                End If
            End Try
            defaultsXml = New XmlDocument()
            ' With XmlResolver set to Nothing, the document does not resolve external resources
            ' such as a DTD while it loads.
            defaultsXml.XmlResolver = Nothing
            defaultsXml.LoadXml(strResponse)
        End Sub

        ''' <summary>
        ''' Posts an author.dll command whose reply is an HTML header followed by raw file bytes.
        ''' The header is read one byte at a time up to its closing html tag, decoded, and returned
        ''' through outputString and responseText. The remaining bytes are copied into contentStream
        ''' and rewound. Any failure returns False, with responseText holding the msg= text or the
        ''' exception message.
        ''' </summary>
        Private Function MakePost(ByVal siteUrl As String, ByVal command As String, ByVal content As String, ByRef contentStream As Stream, ByRef outputString As String) As Boolean
            Dim isTagOpen As Boolean
            Dim strErrorResponse As String
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            Dim requestText As StringBuilder
            Dim data() As Byte
            Dim contentLength As Integer
            Dim requestStream As Stream
            Dim responseStream As Stream
            Dim reader As StreamReader
            Dim result As Boolean = False
            requestText = New StringBuilder()
            request = Nothing
            response = Nothing
            requestStream = Nothing
            responseStream = Nothing
            reader = Nothing

            ' The method parameter carries the command and, after a colon, the version stored by
            ' GetVersion or a fixed fallback. service_name=/ and the caller's fragment follow it,
            ' and a line feed ends the form body.
            requestText.AppendFormat("method={0}:{1}", HttpRequestManager.UrlEncode(command), IIf(serverVersion Is Nothing OrElse serverVersion = "", "12.0.0.4518", serverVersion))
            requestText.Append("&service_name=/")
            requestText.Append(content & vbLf)
            data = Encoding.UTF8.GetBytes(requestText.ToString())
            contentLength = data.Length
            ' The request goes to the author.dll path appended to siteUrl, so siteUrl must be the
            ' web's URL without a trailing slash, or the path would contain a double slash.
            request = CType(WebRequest.Create(siteUrl & "/_vti_bin/_vti_aut/author.dll"), HttpWebRequest)
            request.ContentType = "application/x-www-form-urlencoded; charset=utf-8"
            request.Credentials = networkCredentials
            ' X-Vermeer-Content-Type repeats the form content type. Every RPC post in this class
            ' sends it alongside Content-Type.
            request.Headers.Add("X-Vermeer-Content-Type", "application/x-www-form-urlencoded")
            request.Method = "POST"
            request.ServicePoint.Expect100Continue = True
            'Timeout need to set to highvalue
            request.Timeout = 1800000

            Dim errorMessage As String
            Dim ssb As StringBuilder
            Dim byteRead As Integer
            Dim buff() As Byte
            Dim bytesRead As Integer
            Try
                requestManager.AssociateCredentialConfiguration(request)
                requestStream = request.GetRequestStream()

                ' The body is written in 4096-byte slices: a 10000-byte body goes out as 4096,
                ' 4096 and a final 1808 bytes.
                Dim index As Integer = 0
                While contentLength > 0
                    If contentLength > 4096 Then
                        requestStream.Write(data, index, 4096)
                        contentLength -= 4096
                        index += 4096
                    Else
                        requestStream.Write(data, index, contentLength)
                        Exit While
                    End If
                End While

                data = Nothing
                ' Closing the request stream completes the body before GetResponse is called.
                requestStream.Close()

                response = CType(request.GetResponse(), HttpWebResponse)
                responseStream = response.GetResponseStream()

                ssb = New StringBuilder()
                byteRead = responseStream.ReadByte()

                ' Each less-than sign restarts the tag buffer, so the buffer equals the closing
                ' html tag only right after that tag has been read. Reading then stops after one
                ' more byte, leaving the file bytes in responseStream. Each byte becomes one
                ' character, so the header is read as single-byte text.
                While byteRead >= 0
                    ssb.Append(Convert.ToChar(byteRead))
                    If byteRead = Convert.ToByte("<"c) Then
                        ' beginning tag found - find ending tag
                        isTagOpen = True
                        strErrorResponse = String.Empty
                    End If

                    If isTagOpen Then
                        strErrorResponse &= Convert.ToChar(byteRead)
                        If strErrorResponse = "</html>" Then
                            ' end of html string appended
                            byteRead = responseStream.ReadByte()
                            ssb.Append(Convert.ToChar(byteRead))
                            Exit While
                        End If
                    End If
                    byteRead = responseStream.ReadByte()
                End While
                ssb.Append(Convert.ToChar(byteRead))

                outputString = ssb.ToString()

                ' Whatever follows the header is the document content. contentStream is rewound so
                ' callers can read it from the start.
                If contentStream IsNot Nothing Then
                    buff = New Byte(4096) {}
                    bytesRead = responseStream.Read(buff, 0, buff.Length)

                    While bytesRead > 0
                        contentStream.Write(buff, 0, bytesRead)
                        Array.Clear(buff, 0, buff.Length)
                        bytesRead = responseStream.Read(buff, 0, buff.Length)
                    End While
                    contentStream.Position = 0
                End If
                ' Decoding happens after the raw split, so it cannot shift where the file bytes
                ' begin.
                outputString = HttpRequestManager.HtmlDecode(outputString, AllowFormFields)

                responseText = outputString
                ' A msg= field marks a failed command. Its text replaces responseText, and the
                ' call returns False.
                errorMessage = ExtractHtmlString(responseText, "msg")
                If Not errorMessage = "" Then
                    responseText = errorMessage
                    result = False
                Else
                    result = True
                End If
            Catch ex As Exception
                ' Any exception is logged together with the request text, and its message becomes
                ' responseText.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "MakePost", requestText.ToString())
                responseText = ex.Message
                result = False
            Finally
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
                If response IsNot Nothing Then
                    response.Close()
                    response = Nothing
                End If
                request = Nothing
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Sends the same request and splits the header the same way as the Stream overload, but
        ''' writes the content bytes to writer and flushes after each block. Nothing is rewound.
        ''' </summary>
        Private Function MakePost(ByVal siteUrl As String, ByVal command As String, ByVal content As String, ByVal writer As BinaryWriter, ByRef outputString As String) As Boolean
            Dim isTagOpen As Boolean
            Dim strErrorResponse As String
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            Dim requestText As StringBuilder
            Dim data() As Byte
            Dim contentLength As Integer
            Dim requestStream As Stream
            Dim responseStream As Stream
            Dim reader As StreamReader
            Dim result As Boolean = False
            requestText = New StringBuilder()
            request = Nothing
            response = Nothing
            requestStream = Nothing
            responseStream = Nothing
            reader = Nothing

            requestText.AppendFormat("method={0}:{1}", HttpRequestManager.UrlEncode(command), IIf(serverVersion Is Nothing OrElse serverVersion = "", "12.0.0.4518", serverVersion))
            requestText.Append("&service_name=/")
            requestText.Append(content & vbLf)
            data = Encoding.UTF8.GetBytes(requestText.ToString())
            contentLength = data.Length
            request = CType(WebRequest.Create(siteUrl & "/_vti_bin/_vti_aut/author.dll"), HttpWebRequest)
            request.ContentType = "application/x-www-form-urlencoded; charset=utf-8"
            request.Credentials = networkCredentials
            request.Headers.Add("X-Vermeer-Content-Type", "application/x-www-form-urlencoded")
            request.Method = "POST"
            request.ServicePoint.Expect100Continue = True
            'Timeout need to set to highvalue
            request.Timeout = 1800000

            Dim errorMessage As String
            Dim ssb As StringBuilder
            Dim byteRead As Integer
            Dim blockArray() As Byte
            Dim bytesRead As Integer
            Try
                requestManager.AssociateCredentialConfiguration(request)
                requestStream = request.GetRequestStream()

                Dim index As Integer = 0
                While contentLength > 0
                    If contentLength > 4096 Then
                        requestStream.Write(data, index, 4096)
                        contentLength -= 4096
                        index += 4096
                    Else
                        requestStream.Write(data, index, contentLength)
                        Exit While
                    End If
                End While

                data = Nothing
                requestStream.Close()

                response = CType(request.GetResponse(), HttpWebResponse)
                responseStream = response.GetResponseStream()

                ssb = New StringBuilder()
                byteRead = responseStream.ReadByte()

                While byteRead >= 0
                    ssb.Append(Convert.ToChar(byteRead))
                    If byteRead = Convert.ToByte("<"c) Then
                        ' beginning tag found - find ending tag
                        isTagOpen = True
                        strErrorResponse = String.Empty
                    End If

                    If isTagOpen Then
                        strErrorResponse &= Convert.ToChar(byteRead)
                        If strErrorResponse = "</html>" Then
                            ' end of html string appended
                            byteRead = responseStream.ReadByte()
                            ssb.Append(Convert.ToChar(byteRead))
                            Exit While
                        End If
                    End If
                    byteRead = responseStream.ReadByte()
                End While
                ssb.Append(Convert.ToChar(byteRead))

                outputString = ssb.ToString()

                If writer IsNot Nothing Then
                    blockArray = New Byte(4096) {}
                    bytesRead = responseStream.Read(blockArray, 0, blockArray.Length)

                    While bytesRead > 0
                        writer.Write(blockArray, 0, bytesRead)
                        writer.Flush()
                        Array.Clear(blockArray, 0, blockArray.Length)
                        bytesRead = responseStream.Read(blockArray, 0, blockArray.Length)
                    End While
                End If
                outputString = HttpRequestManager.HtmlDecode(outputString, AllowFormFields)
                responseText = outputString
                errorMessage = ExtractHtmlString(responseText, "msg")
                If Not errorMessage = "" Then
                    responseText = errorMessage
                    result = False
                Else
                    result = True
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "MakePost", requestText.ToString())
                responseText = ex.Message
                result = False
            Finally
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
                If response IsNot Nothing Then
                    response.Close()
                    response = Nothing
                End If
                request = Nothing
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Downloads a file with a GET of fileUrl rather than an RPC post, and streams the body
        ''' into writer. The credentials come from a cache keyed on the scheme and host of the
        ''' unescaped URL, with the scheme chosen by the authentication type. Returns True on
        ''' success; any error is logged with the URL, sets responseText and returns False.
        ''' </summary>
        Private Function MakePost(ByVal fileUrl As String, ByVal writer As BinaryWriter) As Boolean
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            Dim requestStream As Stream
            Dim responseStream As Stream
            Dim reader As StreamReader
            Dim result As Boolean = False
            request = Nothing
            response = Nothing
            requestStream = Nothing
            responseStream = Nothing
            reader = Nothing

            request = CType(WebRequest.Create(fileUrl), HttpWebRequest)
            request.ServicePoint.Expect100Continue = True
            request.Timeout = 1800000
            Try
                ' The URL is unescaped only to read its scheme and host. The request itself uses
                ' fileUrl exactly as given.
                Dim unescapedUrl As String = HttpRequestManager.UnescapeDataString(fileUrl)
                Dim fileUri As Uri = New Uri(unescapedUrl)
                Dim siteUrl As String = fileUri.GetLeftPart(UriPartial.Authority)
                ' For an authentication type other than Basic, Digest, NTLM or Negotiate, the
                ' cache is empty and the request carries no credentials from it.
                request.Credentials = CreateAuthenticationHeadRequestCache(siteUrl)
                requestManager.AssociateCredentialConfiguration(request)
                response = CType(request.GetResponse(), HttpWebResponse)
                responseStream = response.GetResponseStream()

                If writer IsNot Nothing Then
                    Dim blockArray() As Byte = New Byte(4096) {}
                    Dim bytesRead As Integer = responseStream.Read(blockArray, 0, blockArray.Length)

                    While bytesRead > 0
                        writer.Write(blockArray, 0, bytesRead)
                        writer.Flush()
                        Array.Clear(blockArray, 0, blockArray.Length)
                        bytesRead = responseStream.Read(blockArray, 0, blockArray.Length)
                    End While
                End If
                result = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "MakePost", fileUrl, ex.Message)
                responseText = ex.Message
                result = False
            Finally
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
                If response IsNot Nothing Then
                    response.Close()
                    response = Nothing
                End If
                request = Nothing
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Sends an author.dll command and returns the open HttpWebResponse without reading it, so
        ''' the caller owns the response and must close it. On failure it returns Nothing, with the
        ''' exception message in responseText. A msg= error is not detected here because the body is
        ''' never read.
        ''' </summary>
        Private Function MakePost(ByVal siteUrl As String, ByVal command As String, ByVal content As String) As HttpWebResponse
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            Dim requestText As StringBuilder
            Dim data() As Byte
            Dim contentLength As Integer
            Dim requestStream As Stream
            Dim result As Boolean = False
            requestText = New StringBuilder()
            request = Nothing
            response = Nothing
            requestStream = Nothing

            requestText.AppendFormat("method={0}:{1}", HttpRequestManager.UrlEncode(command), IIf(serverVersion Is Nothing OrElse serverVersion = "", "12.0.0.4518", serverVersion))
            requestText.Append("&service_name=/")
            requestText.Append(content & vbLf)
            data = Encoding.UTF8.GetBytes(requestText.ToString())
            contentLength = data.Length
            request = CType(WebRequest.Create(siteUrl & "/_vti_bin/_vti_aut/author.dll"), HttpWebRequest)
            request.ContentType = "application/x-www-form-urlencoded; charset=utf-8"
            request.Credentials = networkCredentials
            request.Headers.Add("X-Vermeer-Content-Type", "application/x-www-form-urlencoded")
            request.Method = "POST"
            request.ServicePoint.Expect100Continue = True
            'Timeout need to set to highvalue
            request.Timeout = 1800000

            Try
                requestManager.AssociateCredentialConfiguration(request)
                requestStream = request.GetRequestStream()

                Dim index As Integer = 0
                While contentLength > 0
                    If contentLength > 4096 Then
                        requestStream.Write(data, index, 4096)
                        contentLength -= 4096
                        index += 4096
                    Else
                        requestStream.Write(data, index, contentLength)
                        Exit While
                    End If
                End While

                data = Nothing
                requestStream.Close()

                response = CType(request.GetResponse(), HttpWebResponse)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "MakePost", requestText.ToString())
                responseText = ex.Message
                result = False
            Finally
                request = Nothing
            End Try
            Return response
        End Function

        ''' <summary>
        ''' GETs fileUrl with the captured credentials and copies the body into contentStream,
        ''' rewinding it to 0. The Boolean result is returned as an Object, and a failure is logged
        ''' and sets responseText. When contentStream is Nothing, the body is discarded and the
        ''' result is still True.
        ''' </summary>
        Private Function MakePost(ByVal fileUrl As String, ByRef contentStream As Stream) As Object
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            Dim responseStream As Stream
            Dim result As Boolean = False
            request = Nothing
            response = Nothing
            responseStream = Nothing

            request = CType(WebRequest.Create(fileUrl), HttpWebRequest)
            request.Credentials = networkCredentials
            request.ServicePoint.Expect100Continue = True
            'Timeout need to set to highvalue
            request.Timeout = 1800000
            Try
                requestManager.AssociateCredentialConfiguration(request)
                response = CType(request.GetResponse(), HttpWebResponse)
                responseStream = response.GetResponseStream()

                If contentStream IsNot Nothing Then
                    Dim buffArray() As Byte = New Byte(4096) {}
                    Dim arrayStream As Integer = responseStream.Read(buffArray, 0, buffArray.Length)

                    While arrayStream > 0
                        contentStream.Write(buffArray, 0, arrayStream)
                        Array.Clear(buffArray, 0, buffArray.Length)
                        arrayStream = responseStream.Read(buffArray, 0, buffArray.Length)
                    End While
                    contentStream.Position = 0
                End If
                result = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "MakePost", fileUrl, ex.Message)
                responseText = ex.Message
                result = False
            Finally
                If response IsNot Nothing Then
                    response.Close()
                    response = Nothing
                End If
                request = Nothing
            End Try

            Return result
        End Function

        ''' <summary>
        ''' The main command post used by most operations. It optionally pre-authenticates, builds
        ''' the request through CreateRpcAuthorRequest, writes the form header and then
        ''' contentStream, and reads the whole reply as text. A msg= reply, a failed request, or a
        ''' request that could not be created returns False, with the reason in responseText.
        ''' </summary>
        Private Function MakePost(ByVal siteUrl As String, ByVal command As String, ByVal content As String, ByVal contentStream As Stream, ByVal allowWriteStreamBuffering As Boolean) As Boolean
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            Dim requestText As StringBuilder
            Dim data() As Byte
            Dim contentLength As Integer
            Dim requestStream As Stream
            Dim responseStream As Stream
            Dim reader As StreamReader
            Dim result As Boolean = False
            Dim errorMessage As String
            Dim userAgent As String = String.Empty
            request = Nothing
            response = Nothing
            responseStream = Nothing
            reader = Nothing

            ' Only an unbuffered upload needs the HEAD request, because HttpWebRequest cannot
            ' resend an unbuffered body after an authentication challenge. CreateRpcRequest uses
            ' the returned user agent only to test whether it is empty.
            If contentStream IsNot Nothing AndAlso Not allowWriteStreamBuffering Then
                userAgent = CreateAuthenticateHeadRequest(siteUrl)
            End If

            request = CreateRpcAuthorRequest(siteUrl, userAgent, allowWriteStreamBuffering, False)
            If request Is Nothing Then
                responseText = "Unable to create web request based on the given authentication type"
                Return False
            Else
                requestText = New StringBuilder()
                requestText.AppendFormat("method={0}:{1}", HttpUtility.UrlEncode(command), IIf(serverVersion Is Nothing OrElse serverVersion = "", "12.0.0.4518", serverVersion))
                requestText.Append("&service_name=/")
                requestText.Append(content & vbLf)
                ' Encoding.ASCII replaces any character above 127 with a question mark, so the
                ' command and the fragment must already be URL-encoded.
                data = Encoding.ASCII.GetBytes(requestText.ToString())
                contentLength = data.Length

                Try
                    If contentStream IsNot Nothing AndAlso Not allowWriteStreamBuffering Then
                        ' With buffering off, the length must be declared before GetRequestStream.
                        ' It is the header byte count plus contentStream.Length, for example 180 +
                        ' 50000 = 50180. contentStream is copied from its current position, so it
                        ' must be at position 0 for the written bytes to match the declared
                        ' length.
                        request.ContentLength = contentLength + contentStream.Length
                    End If

                    requestStream = request.GetRequestStream()

                    Dim index As Integer = 0
                    While contentLength > 0
                        If contentLength > 4096 Then
                            requestStream.Write(data, index, 4096)
                            contentLength -= 4096
                            index += 4096
                        Else
                            requestStream.Write(data, index, contentLength)
                            Exit While
                        End If
                    End While

                    data = Nothing

                    'if content stream is not null, write the content
                    If contentStream IsNot Nothing Then
                        ' New Byte(4095) holds 4096 bytes. The stream is copied until Read returns
                        ' 0.
                        Dim buffArray() As Byte = New Byte(4095) {}
                        Dim arrayStream As Integer = contentStream.Read(buffArray, 0, buffArray.Length)

                        While arrayStream > 0
                            requestStream.Write(buffArray, 0, arrayStream)
                            Array.Clear(buffArray, 0, buffArray.Length)
                            arrayStream = contentStream.Read(buffArray, 0, buffArray.Length)
                        End While
                    End If

                    requestStream.Close()
                    response = CType(request.GetResponse(), HttpWebResponse)

                    responseStream = response.GetResponseStream()
                    reader = New StreamReader(responseStream)

                    responseText = reader.ReadToEnd()
                    ' Bare line feeds become CRLF because the meta_info parsers and
                    ' GetMetadataForVersionsEx search for a CRLF before each list tag.
                    responseText = responseText.Replace(vbLf, vbCrLf)
                    responseText = HttpRequestManager.HtmlDecode(responseText, AllowFormFields)

                    errorMessage = ExtractHtmlString(responseText, "msg")
                    If Not errorMessage = "" Then
                        responseText = errorMessage
                        result = False
                    Else
                        result = True
                    End If
                Catch ex As Exception
                    result = False
                    responseText = ex.Message
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "MakePost-Content Stream", ex.Message)
                Finally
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

                    If response IsNot Nothing Then
                        response.Close()
                        response = Nothing
                    End If

                    request = Nothing
                End Try

                Return result
            End If
        End Function

        ''' <summary>
        ''' Streams another server's response into a put document request. It always sends the HEAD
        ''' pre-authentication and builds an unbuffered request, so the declared ContentLength must
        ''' equal the bytes the source supplies. The source stream is disposed after copying, and
        ''' the reply is checked for msg= like the other posts.
        ''' </summary>
        Private Function MakePost(ByVal siteUrl As String, ByVal command As String, ByVal content As String, ByVal contentLength As String, ByVal serverResponse As HttpWebResponse) As Boolean
            Dim utf8NoBom As UTF8Encoding
            Dim request As HttpWebRequest
            Dim index As Integer
            Dim requestText As StringBuilder
            Dim data() As Byte
            Dim contentLengthdata As Integer
            Dim requestStream As Stream
            Dim result As Boolean = False
            Dim errorMessage As String
            Dim userAgent As String = String.Empty
            requestText = New StringBuilder()
            request = Nothing
            requestStream = Nothing
            utf8NoBom = New UTF8Encoding(False)
            userAgent = CreateAuthenticateHeadRequest(siteUrl)
            request = CreateRpcAuthorRequest(siteUrl, userAgent, False, False)

            requestText.AppendFormat("method={0}:{1}", HttpRequestManager.UrlEncode(command), IIf(serverVersion Is Nothing OrElse serverVersion = "", "12.0.0.4518", serverVersion))
            requestText.Append("&service_name=/")
            requestText.Append(content & vbLf)
            data = Encoding.UTF8.GetBytes(requestText.ToString())
            contentLengthdata = data.Length

            Try
                Dim buffArray() As Byte
                Dim bytesRead As Integer
                ' CDbl parses the text with the current culture. For a 180-byte header and a
                ' contentLength of 50000, the declared length is 50180.
                request.ContentLength = CLng(contentLengthdata + CDbl(contentLength))
                requestStream = request.GetRequestStream()

                index = 0
                While contentLengthdata > 0
                    If contentLengthdata > 4096 Then
                        requestStream.Write(data, index, 4096)
                        contentLengthdata -= 4096
                        index += 4096
                    Else
                        requestStream.Write(data, index, contentLengthdata)
                        Exit While
                    End If
                End While

                data = Nothing

                If serverResponse IsNot Nothing Then
                    ' sourceStream is declared As Object, so its Read calls are late-bound. The
                    ' Using block still disposes the stream when the copy ends.
                    Using sourceStream As Object = serverResponse.GetResponseStream()
                        buffArray = New Byte(4095) {}
                        bytesRead = sourceStream.Read(buffArray, 0, buffArray.Length)

                        While bytesRead > 0
                            requestStream.Write(buffArray, 0, bytesRead)
                            ' Flushing after each block pushes it toward the server as soon as it
                            ' is written.
                            requestStream.Flush()
                            Array.Clear(buffArray, 0, buffArray.Length)
                            bytesRead = sourceStream.Read(buffArray, 0, buffArray.Length)
                        End While
                    End Using
                Else
                    responseText = "source response is null"
                End If

                requestStream.Close()
                Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    Using responseStream As Stream = response.GetResponseStream()
                        Using reader As StreamReader = New StreamReader(responseStream)
                            responseText = reader.ReadToEnd()
                            responseText = responseText.Replace(vbLf, vbCrLf)
                            responseText = HttpRequestManager.HtmlDecode(responseText, AllowFormFields)
                            errorMessage = ExtractHtmlString(responseText, "msg")
                            If Not errorMessage = "" Then
                                responseText = errorMessage
                                result = False
                            Else
                                result = True
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "MakePost-Response", ex.Message)
                responseText = ex.Message
                result = False
            Finally
                request = Nothing
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Posts a command to the shtml.dll endpoint and reads the reply as text into responseText.
        ''' Unlike MakePost, it sends no version after the colon until GetVersion has set one, it
        ''' always sets ContentLength, and it records the status of any WebException in lastStatus
        ''' for GetVersion to report.
        ''' </summary>
        Private Function MakeHtmlPost(ByVal siteUrl As String, ByVal command As String, ByVal content As String, ByVal allowWriteStreamBuffering As Boolean) As Boolean
            Dim userAgent As String
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            Dim index As Integer
            Dim requestText As StringBuilder
            Dim data() As Byte
            Dim contentLength As Integer
            Dim requestStream As Stream
            Dim responseStream As Stream
            Dim reader As StreamReader
            Dim result As Boolean = False
            requestText = New StringBuilder()
            request = Nothing
            response = Nothing
            requestStream = Nothing
            responseStream = Nothing
            reader = Nothing

            requestText.AppendFormat("method={0}:{1}", HttpRequestManager.UrlEncode(command), IIf(serverVersion Is Nothing OrElse serverVersion = "", "", serverVersion))
            requestText.Append("&service_name=/")
            requestText.Append(content & vbLf)
            data = Encoding.UTF8.GetBytes(requestText.ToString())
            contentLength = data.Length

            Dim errorMessage As String
            ' With buffering off, a HEAD request authenticates first, as in MakePost. With
            ' buffering on, userAgent stays Nothing and CreateRpcRequest attaches the captured
            ' credentials.
            If Not allowWriteStreamBuffering Then
                userAgent = CreateAuthenticateHeadRequest(siteUrl)
            End If
            request = CreateRpcHtmlRequest(siteUrl, userAgent, allowWriteStreamBuffering)
            ' ContentLength is set even when buffering is on, and it must match the byte count
            ' written below.
            request.ContentLength = contentLength
            Try
                requestStream = request.GetRequestStream()

                index = 0
                While contentLength > 0
                    If contentLength > 4096 Then
                        requestStream.Write(data, index, 4096)
                        contentLength -= 4096
                        index += 4096
                    Else
                        requestStream.Write(data, index, contentLength)
                        Exit While
                    End If
                End While

                data = Nothing
                requestStream.Close()

                response = CType(request.GetResponse(), HttpWebResponse)
                responseStream = response.GetResponseStream()
                reader = New StreamReader(responseStream)
                responseText = reader.ReadToEnd()
                responseText = responseText.Replace(vbLf, vbCrLf)
                responseText = HttpRequestManager.HtmlDecode(responseText, AllowFormFields)
                errorMessage = ExtractHtmlString(responseText, "msg")
                If Not errorMessage = "" Then
                    responseText = errorMessage
                    result = False
                Else
                    result = True
                End If
            Catch ex As WebException
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "MakeHtmlPost", requestText.ToString(), ex.Message)
                lastStatus = ex.Status
                responseText = ex.Message
                result = False
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "MakeHtmlPost", requestText.ToString())
                responseText = ex.Message
                result = False
            Finally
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
                If response IsNot Nothing Then
                    response.Close()
                    response = Nothing
                End If
                request = Nothing
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Starts a get document request and returns the open response without reading it, so it
        ''' can be handed to UploadDocumentFromResponse. A fileVersion of -1 asks for the current
        ''' document. The caller must close the response; a Nothing result means the request failed,
        ''' with the reason in responseText.
        ''' </summary>
        Public Function GetServerResponse(ByVal siteUrl As String, ByVal fileUrl As String, ByVal fileVersion As String) As HttpWebResponse
            Dim requestText As StringBuilder = New StringBuilder()
            requestText.AppendFormat("&document_name={0}", HttpRequestManager.UrlEncode(fileUrl))
            requestText.AppendFormat("&get_option={0}{1}", "none", IIf(fileVersion = "-1", "", "&doc_version=V" & fileVersion))
            Return MakePost(siteUrl, "get document", requestText.ToString())
        End Function

        ''' <summary>
        ''' GETs fileUrl with the captured credentials and returns the open response for the caller
        ''' to read and close. Any error is logged and then thrown as an Exception with its message.
        ''' </summary>
        Friend Function RoundTrip(ByVal fileUrl As String) As HttpWebResponse
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            Dim result As Boolean = False
            request = Nothing
            response = Nothing
            request = CType(WebRequest.Create(fileUrl), HttpWebRequest)
            request.Credentials = networkCredentials
            request.ServicePoint.Expect100Continue = True
            'Timeout need to set to highvalue
            request.Timeout = 1800000
            Try
                ' Clearing responseText first makes the check below depend only on this call, not
                ' on text left by an earlier request.
                responseText = String.Empty
                requestManager.AssociateCredentialConfiguration(request)
                response = CType(request.GetResponse(), HttpWebResponse)
                result = True
            Catch ex As Exception
                result = False
                responseText = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "MakePost", fileUrl, ex.Message)
            Finally
            End Try
            If Not String.IsNullOrEmpty(responseText) Then
                Throw New Exception(responseText)
            End If
            Return response
        End Function

        Private Function SendPost(ByVal siteUrl As String, ByVal command As String, ByVal content As String, ByVal contentStream As Stream, ByVal allowWriteStreamBuffering As Boolean) As Object
            Return MakePost(siteUrl, command, content, contentStream, allowWriteStreamBuffering)
        End Function

        Private Function SendPost(ByVal siteUrl As String, ByVal command As String, ByVal content As String, ByVal contentStream As Stream) As Boolean
            Return MakePost(siteUrl, command, content, contentStream, True)
        End Function

        ''' <summary>
        ''' Sends a HEAD request to siteUrl with credentials registered in a CredentialCache under
        ''' the scheme that matches the manager's authentication type, and returns a product name
        ''' and version string. The string is non-empty for Basic, Digest, NTLM, Negotiate and forms
        ''' mode, and the HEAD is sent only then. Any error is logged, and the string is still
        ''' returned.
        ''' </summary>
        Public Function CreateAuthenticateHeadRequest(ByVal siteUrl As String) As String
            Dim cacheCredential As CredentialCache
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            Dim userAgent As String = String.Empty
            request = Nothing
            response = Nothing
            cacheCredential = Nothing
            Dim key As String
            Dim value As String
            Try
                cacheCredential = New CredentialCache()
                request = CType(WebRequest.Create(siteUrl), HttpWebRequest)
                Select Case requestManager.AuthenticationType
                    Case WindowsAuthenticationType.Basic
                        userAgent = ErrorLog.ActiveErrorLogWriter.ProductName & "/" & ErrorLog.ActiveErrorLogWriter.ProductVersion
                        cacheCredential.Add(New Uri(siteUrl), "Basic", CType(networkCredentials, NetworkCredential))
                        request.Credentials = cacheCredential
                        request.PreAuthenticate = True
                    Case WindowsAuthenticationType.Digest
                        userAgent = ErrorLog.ActiveErrorLogWriter.ProductName & "/" & ErrorLog.ActiveErrorLogWriter.ProductVersion
                        cacheCredential.Add(New Uri(siteUrl), "Digest", CType(networkCredentials, NetworkCredential))
                        request.Credentials = cacheCredential
                        request.PreAuthenticate = True
                    Case WindowsAuthenticationType.Ntlm
                        userAgent = ErrorLog.ActiveErrorLogWriter.ProductName & "/" & ErrorLog.ActiveErrorLogWriter.ProductVersion
                        cacheCredential.Add(New Uri(siteUrl), "NTLM", CType(networkCredentials, NetworkCredential))
                        request.Credentials = cacheCredential
                        request.PreAuthenticate = False
                        ' UnsafeAuthenticatedConnectionSharing allows the connection authenticated
                        ' by this HEAD to be reused by later requests.
                        request.UnsafeAuthenticatedConnectionSharing = True
                    Case WindowsAuthenticationType.Negotiate
                        userAgent = ErrorLog.ActiveErrorLogWriter.ProductName & "/" & ErrorLog.ActiveErrorLogWriter.ProductVersion
                        cacheCredential.Add(New Uri(siteUrl), "Negotiate", CType(networkCredentials, NetworkCredential))
                        request.Credentials = cacheCredential
                        request.PreAuthenticate = True
                        request.UnsafeAuthenticatedConnectionSharing = True
                    Case Else
                        ' Sets userAgent only if the authentication
                        ' will be done using client application profile
                        If requestManager.AuthenticationMode = AuthenticationManagement.AuthenticationMode.Forms Then
                            userAgent = ErrorLog.ActiveErrorLogWriter.ProductName & "/" & ErrorLog.ActiveErrorLogWriter.ProductVersion
                            request.PreAuthenticate = True
                            request.UseDefaultCredentials = False
                        Else
                            ' Sets the authentication without user-agent
                            userAgent = String.Empty
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "CreateAuthenticateHeadRequest", "No pre-authentication required", requestManager.AuthenticationType.ToString())
                        End If
                End Select
                If Not String.IsNullOrEmpty(userAgent) Then
                    requestManager.AssociateCredentialConfiguration(request)
                    request.Method = "HEAD"
                    request.Timeout = 1800000
                    response = CType(request.GetResponse(), HttpWebResponse)
                End If
            Catch ex As WebException
                If ex.Response IsNot Nothing Then
                    Try
                        response = CType(ex.Response, HttpWebResponse)
                        If response IsNot Nothing Then
                            ' For 401 and 403 replies, every non-empty response header is logged,
                            ' including any WWW-Authenticate header the server sent.
                            If response.StatusCode = HttpStatusCode.Unauthorized OrElse response.StatusCode = HttpStatusCode.Forbidden Then
                                For Each key In response.Headers.Keys
                                    value = response.Headers.[Get](key)
                                    If Not String.IsNullOrEmpty(value) Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "CreateAuthenticateHeadRequest", "GetHeaderDetails", key, value)
                                    End If
                                Next
                            End If
                        End If
                    Catch ex2 As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "CreateAuthenticateHeadRequest", "On processing error response", ex2.Message)
                    End Try
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "CreateAuthenticateHeadRequest", "Error response is null")
                End If
            Catch ex3 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "CreateAuthenticateHeadRequest", ex3.Message)
            Finally
                ' The HEAD response, or the error response taken from the exception, is closed
                ' here on every path.
                If response IsNot Nothing Then
                    response.Close()
                    response = Nothing
                End If
            End Try
            Return userAgent
        End Function

        ''' <summary>
        ''' Builds the same scheme-specific CredentialCache as CreateAuthenticateHeadRequest without
        ''' sending anything. For any other authentication type the returned cache is empty. If the
        ''' captured credentials cannot be cast to NetworkCredential, the error is logged and the
        ''' empty cache is returned.
        ''' </summary>
        Public Function CreateAuthenticationHeadRequestCache(ByVal siteUrl As String) As CredentialCache
            Dim cacheCredential As CredentialCache = Nothing
            Try
                cacheCredential = New CredentialCache()
                Select Case requestManager.AuthenticationType
                    Case WindowsAuthenticationType.Basic
                        cacheCredential.Add(New Uri(siteUrl), "Basic", CType(networkCredentials, NetworkCredential))
                    Case WindowsAuthenticationType.Digest
                        cacheCredential.Add(New Uri(siteUrl), "Digest", CType(networkCredentials, NetworkCredential))
                    Case WindowsAuthenticationType.Ntlm
                        cacheCredential.Add(New Uri(siteUrl), "NTLM", CType(networkCredentials, NetworkCredential))
                    Case WindowsAuthenticationType.Negotiate
                        cacheCredential.Add(New Uri(siteUrl), "Negotiate", CType(networkCredentials, NetworkCredential))
                End Select
            Catch ex As WebException
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "CreateAuthenticationHeadRequestCache", "Error response is null")
            Catch ex3 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "CreateAuthenticationHeadRequestCache", ex3.Message)
            End Try

            Return cacheCredential
        End Function

        ''' <summary>
        ''' Builds a POST to the author.dll endpoint through CreateRpcRequest.
        ''' </summary>
        Public Function CreateRpcAuthorRequest(ByVal siteUrl As String, ByVal userAgent As String, ByVal allowWriteStreamBuffering As Boolean, Optional ByVal serverVersionCheck As Boolean = False) As HttpWebRequest
            Return CreateRpcRequest(siteUrl, userAgent, allowWriteStreamBuffering, "/_vti_bin/_vti_aut/author.dll")
        End Function

        ''' <summary>
        ''' Builds a POST to the shtml.dll _vti_rpc endpoint through CreateRpcRequest. MakeHtmlPost
        ''' uses it, so GetVersion and ConvertUrlToWebUrlAndLeafName go through it.
        ''' </summary>
        Public Function CreateRpcHtmlRequest(ByVal siteUrl As String, ByVal userAgent As String, ByVal allowWriteStreamBuffering As Boolean) As HttpWebRequest
            Return CreateRpcRequest(siteUrl, userAgent, allowWriteStreamBuffering, "/_vti_bin/shtml.dll/_vti_rpc")
        End Function

        ''' <summary>
        ''' Creates the form POST for an RPC endpoint and chooses its credentials. A buffered
        ''' request, or an unbuffered one with an empty userAgent, gets the captured credentials. An
        ''' unbuffered one after a HEAD gets a CredentialCache with the same scheme the HEAD used.
        ''' Creation errors are logged and rethrown as a new Exception that carries only the
        ''' message.
        ''' </summary>
        Public Function CreateRpcRequest(ByVal siteUrl As String, ByVal userAgent As String, ByVal allowWriteStreamBuffering As Boolean, ByVal endPointRpcUrl As String) As HttpWebRequest
            Dim request As HttpWebRequest = Nothing
            Dim cacheCredential As CredentialCache = Nothing
            Dim authMode As AuthenticationManagement.AuthenticationMode
            Try
                request = CType(WebRequest.Create(siteUrl & endPointRpcUrl), HttpWebRequest)
                request.ContentType = "application/x-www-form-urlencoded"
                request.Headers.Add("X-Vermeer-Content-Type", "application/x-www-form-urlencoded")
                request.Method = "POST"
                If Not allowWriteStreamBuffering Then
                    request.AllowWriteStreamBuffering = False
                    ' The 30-minute ReadWriteTimeout bounds each read or write on the unbuffered
                    ' stream, separately from the overall Timeout set below.
                    request.ReadWriteTimeout = 1800000
                    If Not String.IsNullOrEmpty(userAgent) Then
                        Try
                            cacheCredential = New CredentialCache()
                            Select Case requestManager.AuthenticationType
                                Case WindowsAuthenticationType.Basic
                                    cacheCredential.Add(New Uri(siteUrl), "Basic", CType(networkCredentials, NetworkCredential))
                                    request.Credentials = cacheCredential
                                    request.PreAuthenticate = True
                                Case WindowsAuthenticationType.Digest
                                    cacheCredential.Add(New Uri(siteUrl), "Digest", CType(networkCredentials, NetworkCredential))
                                    request.Credentials = cacheCredential
                                    request.PreAuthenticate = True
                                Case WindowsAuthenticationType.Ntlm
                                    cacheCredential.Add(New Uri(siteUrl), "NTLM", CType(networkCredentials, NetworkCredential))
                                    request.Credentials = cacheCredential
                                    request.PreAuthenticate = False
                                    request.UnsafeAuthenticatedConnectionSharing = True
                                Case WindowsAuthenticationType.Negotiate
                                    cacheCredential.Add(New Uri(siteUrl), "Negotiate", CType(networkCredentials, NetworkCredential))
                                    request.Credentials = cacheCredential
                                    request.PreAuthenticate = True
                                Case Else
                                    ' Forms mode turns off default credentials. Any other unlisted
                                    ' type is logged and falls back to the captured credentials.
                                    authMode = requestManager.AuthenticationMode
                                    If authMode = AuthenticationManagement.AuthenticationMode.Forms Then
                                        request.UseDefaultCredentials = False
                                    Else
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "CreateRpcRequest", endPointRpcUrl, "No specific authentication", requestManager.AuthenticationType.ToString())
                                        request.Credentials = networkCredentials
                                    End If
                            End Select
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "CreateRpcRequest", endPointRpcUrl, "Setting properties based on authentication methods", ex.Message)
                        End Try
                    Else
                        request.Credentials = networkCredentials
                    End If
                Else
                    request.Credentials = networkCredentials
                End If
            Catch ex2 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "CreateRpcRequest", endPointRpcUrl, ex2.Message)
                Throw New Exception(ex2.Message)
            Finally
                ' The Finally block applies the manager's configuration, the 100-continue setting
                ' and the 30-minute timeout on the success path as well as before the rethrow.
                requestManager.AssociateCredentialConfiguration(request)
                If request IsNot Nothing Then
                    request.ServicePoint.Expect100Continue = True
                    request.Timeout = 1800000
                End If
            End Try
            Return request
        End Function

        ''' <summary>
        ''' Despite its name, this sends a GET. StartWebRequestUrl builds the URL from inputParams,
        ''' and the body is stored in urlRpcResponse. Any error, including a Nothing request from
        ''' StartWebRequestUrl, is logged, sets responseText to the message and returns False.
        ''' </summary>
        Private Function MakeUrlRpcPost(ByVal siteUrl As String, ByVal inputParams As NameValueCollection) As Boolean
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            Dim requestText As StringBuilder
            Dim responseStream As Stream
            Dim reader As StreamReader
            Dim result As Boolean = True

            requestText = New StringBuilder()
            request = Nothing
            response = Nothing
            responseStream = Nothing
            reader = Nothing

            Try
                request = StartWebRequestUrl(siteUrl, inputParams)
                response = CType(request.GetResponse(), HttpWebResponse)

                responseStream = response.GetResponseStream()
                reader = New StreamReader(responseStream)

                urlRpcResponse = reader.ReadToEnd()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "MakeUrlRpcPost", requestText.ToString())
                responseText = ex.Message
                result = False
            Finally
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
                If response IsNot Nothing Then
                    response.Close()
                    response = Nothing
                End If
                request = Nothing
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Creates the GET request from the joined parameters with the captured credentials. On
        ''' error it logs and returns Nothing.
        ''' </summary>
        Private Function StartWebRequestUrl(ByVal siteUrl As String, ByVal inputParams As NameValueCollection) As HttpWebRequest
            Dim request As HttpWebRequest
            Try
                Dim requestText As StringBuilder = New StringBuilder()
                RequestFormatUrl(requestText, inputParams)
                request = CType(WebRequest.Create(requestText.ToString()), HttpWebRequest)
                request.Credentials = networkCredentials
                requestManager.AssociateCredentialConfiguration(request)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "StartWebRequestUrl", ex.Message)
            End Try
            Return request
        End Function

        ''' <summary>
        ''' Joins inputParams into a URL. The first entry is written as its key followed directly by
        ''' its value, so callers put the base web URL as the key and the endpoint path with its
        ''' question mark as the value. Later entries follow as &amp;key=value without URL-encoding,
        ''' giving for example web URL, /_vti_bin/owssvr.dll?&amp;Cmd=Display.
        ''' </summary>
        Private Sub RequestFormatUrl(ByVal requestText As StringBuilder, ByVal inputParams As NameValueCollection)
            Dim firstParam As Boolean
            Dim key As String
            Try
                firstParam = True
                For Each key In inputParams
                    If firstParam Then
                        requestText.AppendFormat("{0}{1}", key, inputParams(key))
                        firstParam = False
                    Else
                        requestText.AppendFormat("&{0}={1}", key, inputParams(key))
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "AddCollection", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Adds to booleanFields the name attribute of each schema AttributeType element whose
        ''' inner XML mentions boolean. A node that is not an XmlElement fails the loop's cast; the
        ''' error is logged, and the names found so far are kept.
        ''' </summary>
        Private Sub GetBooleanType(ByVal attributesNodes As XmlNodeList)
            Dim booleanName As String = String.Empty
            Dim attributeNode As XmlElement
            Try
                If attributesNodes.Count > 0 Then
                    For Each attributeNode In attributesNodes
                        If attributeNode.InnerXml.Contains("boolean") Then
                            booleanFields.Add(attributeNode.GetAttribute("name"))
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetBooleanType", ex.Message)
            End Try
        End Sub

        Private Sub GetInternalNameForMetadata(ByVal xDocument As XmlDocument)
            Dim metadata As New Hashtable()
            Dim names As New Hashtable()
            Dim rowNodes As XmlNodeList
            Dim rowNode As XmlElement
            Dim index As String
            Dim i As Integer
            Dim isFoundTextProperty As Boolean
            Dim metadataName, metadataValue As String
            Try
                rowNodes = xDocument.GetElementsByTagName("z:row")
                If booleanFields.Count <= 0 Then
                    GetBooleanType(xDocument.GetElementsByTagName("s:AttributeType"))
                End If
                If rowNodes.Count > 0 Then
                    For Each rowNode In rowNodes
                        names = New Hashtable()
                        For i = 0 To rowNode.Attributes.Count - 1
                            isFoundTextProperty = False
                            metadataName = GetValidMetadataName(rowNode.Attributes(i).Name, isFoundTextProperty)
                            metadataValue = GetValidMetadataValue(rowNode.Attributes(i).Value)
                            If booleanFields.Contains(rowNode.Attributes(i).Name) Then
                                If metadataValue = "0" Then
                                    metadataValue = CStr(False)
                                ElseIf metadataValue = "1" Then
                                    metadataValue = CStr(True)
                                End If
                            End If

                            If Not names.ContainsKey(metadataName) Or Not isFoundTextProperty Then
                                names(metadataName) = metadataValue
                            End If
                        Next
                        index = CStr(names("vti_sourcecontrolversion"))
                        versionMetadata.Add("V" & index, names)
                    Next
                Else
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetInternalNameForMetadata", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reads every z:row element of an owssvr.dll XML result into names. Each attribute is
        ''' renamed through GetValidMetadataName, and 0 and 1 in boolean fields become False and
        ''' True. All rows write into the same table, so with several rows the later row's values
        ''' replace earlier ones. Errors are logged, and entries already added are kept.
        ''' </summary>
        Private Sub GetInternalNameForMetadata(ByVal xDocument As XmlDocument, ByRef names As Hashtable)
            Dim metadata As New Hashtable()
            Dim rowNodes As XmlNodeList
            Dim rowNode As XmlElement
            Dim i As Integer
            Dim isFoundTextProperty As Boolean
            Dim metadataName, metadataValue As String
            Try
                rowNodes = xDocument.GetElementsByTagName("z:row")
                ' booleanFields is filled only while it is empty, so the schema of the first
                ' result decides which fields are converted in all later results on this instance.
                If booleanFields.Count <= 0 Then
                    GetBooleanType(xDocument.GetElementsByTagName("s:AttributeType"))
                End If
                If rowNodes.Count > 0 Then
                    For Each rowNode In rowNodes
                        For i = 0 To rowNode.Attributes.Count - 1
                            isFoundTextProperty = False
                            metadataName = GetValidMetadataName(rowNode.Attributes(i).Name, isFoundTextProperty)
                            metadataValue = rowNode.Attributes(i).Value
                            ' The boolean check uses the raw attribute name as it appears in the
                            ' XML, not the renamed key.
                            If booleanFields.Contains(rowNode.Attributes(i).Name) Then
                                If metadataValue = "0" Then
                                    metadataValue = CStr(False)
                                ElseIf metadataValue = "1" Then
                                    metadataValue = CStr(True)
                                End If
                            End If

                            ' Attributes whose raw name starts with vti_ only fill keys that are
                            ' not yet present, while all other attributes always write. So when a
                            ' row has both vti_title and ows_Title, the value from ows_Title ends
                            ' up under vti_title, whichever attribute comes first.
                            If Not names.ContainsKey(metadataName) Or Not isFoundTextProperty Then
                                names(metadataName) = metadataValue
                            End If
                        Next
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetInternalNameForMetadata", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Maps an XML attribute name to the property names used elsewhere in this class. It
        ''' decodes XML name escapes, strips a leading ows_, and renames known columns to vti_
        ''' names: ows_Created_x0020_By decodes to ows_Created By, loses its prefix and becomes
        ''' vti_author. An unknown name is returned decoded and without the prefix.
        ''' isFoundTextProperty reports whether the raw name began with vti_, ignoring case.
        ''' </summary>
        Private Function GetValidMetadataName(ByVal name As String, ByRef isFoundTextProperty As Boolean) As String
            Dim metadataPrefix As String
            Dim validMetadataName As String = String.Empty
            metadataPrefix = "ows_"
            Try
                isFoundTextProperty = name.StartsWith("vti_", StringComparison.InvariantCultureIgnoreCase)

                ' XmlConvert.DecodeName turns escapes such as _x0020_ back into the characters
                ' they encode, here a space.
                validMetadataName = XmlConvert.DecodeName(name)

                ' The prefix test is case-sensitive, while the renames below ignore case.
                If validMetadataName.StartsWith(metadataPrefix, StringComparison.InvariantCulture) Then
                    validMetadataName = validMetadataName.Substring(metadataPrefix.Length)
                End If
                If String.Equals(validMetadataName, "Title", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_title"
                ElseIf String.Equals(validMetadataName, "Description", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_description"
                ElseIf String.Equals(validMetadataName, "ImageCreateDate", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_imgdate"
                ElseIf String.Equals(validMetadataName, "Expiration_x0020_Date", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_expiredate"
                ElseIf String.Equals(validMetadataName, "Last Modified", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(validMetadataName, "Modified", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_timelastmodified"
                ElseIf String.Equals(validMetadataName, "Author", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(validMetadataName, "Created By", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_author"
                ElseIf String.Equals(validMetadataName, "Editor", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(validMetadataName, "Modified By", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_modifiedby"
                ElseIf String.Equals(validMetadataName, "CheckedOutTitle", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(validMetadataName, "LinkCheckedOutTitle", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_sourcecontrolcheckedoutby"
                ElseIf String.Equals(validMetadataName, "FileSizeDisplay", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(validMetadataName, "File Size", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(validMetadataName, "VirusStatus", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_filesize"
                ElseIf String.Equals(validMetadataName, "_CheckInComment", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_sourcecontrolcheckincomment"
                ElseIf String.Equals(validMetadataName, "_IsCurrentVersion", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_currentversion"
                ElseIf String.Equals(validMetadataName, "_UIVersionString", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_sourcecontrolversion"
                ElseIf String.Equals(validMetadataName, "Categories", StringComparison.InvariantCultureIgnoreCase) Then
                    validMetadataName = "vti_Categories"
                End If
            Catch ex As Exception
                ' An exception, such as one raised for a Nothing name, is logged, and the name
                ' built so far is returned. That name is empty if the failure came at the start.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetValidMetadataName", ex.Message)
            End Try

            Return validMetadataName
        End Function

        ''' <summary>
        ''' Drops everything up to and including the first ;# pair, so 12;#Plan becomes Plan, and a
        ''' value without the pair is returned unchanged. Only the first pair is removed, so
        ''' 1;#A;#2;#B becomes A;#2;#B.
        ''' </summary>
        Private Function GetValidMetadataValue(ByVal value As String) As String
            If value.IndexOf(";#") >= 0 Then
                value = value.Substring(value.IndexOf(";#") + 2)
            End If
            Return value
        End Function

        ''' <summary>
        ''' Parses the first meta_info list in docList into a new NameValueCollection assigned to
        ''' tableList, replacing the caller's collection even when nothing is found. Values lose
        ''' their type prefix and are HTML-decoded, and T-flagged values lose their last six
        ''' characters. Add keeps repeated names, so reading such a name gives its values joined by
        ''' commas.
        ''' </summary>
        Private Sub GetMetadataValues(ByVal docList As String, ByRef tableList As NameValueCollection)
            Dim flag As String
            Dim startIndex As Integer
            Dim strFirstPart As String = "<li>meta_info="
            tableList = New NameValueCollection()
            'start indicator of metadata information
            startIndex = docList.IndexOf(strFirstPart)
            Dim metadataName, metadataValue As String
            Dim length As Integer

            'no metadata information
            If -1 = startIndex Then
            Else
                'get metadata information
                docList = docList.Substring(startIndex + strFirstPart.Length)
                ' A marker with no list item after it leaves tableList empty.
                If docList.IndexOf(vbCrLf & "<li") = -1 Then
                    'There is no meta information.
                    Return
                End If
                docList = docList.Substring(docList.IndexOf(vbCrLf & "<li") - 1)
                docList = docList.Substring(1, docList.LastIndexOf(vbCrLf & "</ul>") - 1)

                While docList <> ""
                    Try
                        startIndex = docList.IndexOf(vbCrLf & "<li", 2)
                        If -1 = startIndex Then Exit While

                        'get metadata name
                        metadataName = docList.Substring(6, startIndex - 6)
                        metadataName = HttpUtility.HtmlDecode(metadataName)
                        'get next metadata string
                        docList = docList.Substring(startIndex + 2)
                        startIndex = docList.IndexOf(vbCrLf & "<li")

                        'get metadata value
                        If -1 = startIndex Then
                            'last one
                            startIndex = docList.IndexOf(vbCrLf & "</ul>")
                            If -1 = startIndex Then
                                If docList.StartsWith("<li>") Then
                                    metadataValue = docList.Substring(4)
                                Else
                                    metadataValue = docList
                                End If
                            Else
                                metadataValue = docList.Substring(4, startIndex - 4)
                            End If
                            docList = ""
                        Else
                            metadataValue = docList.Substring(4, startIndex - 4)
                            docList = docList.Substring(startIndex)
                        End If

                        If Not String.IsNullOrEmpty(metadataValue) Then
                            flag = metadataValue.Substring(0, 1)
                            If metadataValue.Length > 2 AndAlso metadataValue.ToString().Chars(2) = "|"c Then
                                metadataValue = HttpUtility.HtmlDecode(metadataValue.Substring(3))
                            End If
                        End If

                        ' Only T-flagged values are shortened here. A 20-character value keeps its
                        ' first 14 characters.
                        If flag = "T" Then
                            length = metadataValue.Length - 6
                            If length < 0 Then
                                length = 0
                            End If
                            metadataValue = metadataValue.ToString().Substring(0, length)
                        End If

                        'set into tableList
                        tableList.Add(metadataName.Trim(), metadataValue.Trim())
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetMetadataValues", ex.Message)
                    End Try
                End While
            End If
        End Sub

        ''' <summary>
        ''' Hashtable variant: it adds into the caller's table instead of replacing it. The indexer
        ''' lets a later value overwrite an earlier one with the same name, including names already
        ''' in the table. The framing, prefix stripping and T-flag shortening match the
        ''' NameValueCollection overload.
        ''' </summary>
        Private Sub GetMetadataValues(ByVal docList As String, ByRef metadataTable As Hashtable)
            Dim flag As String
            Dim startIndex As Integer
            Dim strFirstPart As String = "<li>meta_info="
            'start indicator of metadata information
            startIndex = docList.IndexOf(strFirstPart)
            Dim metadataName, metadataValue As String
            Dim length As Integer

            'no metadata information
            If -1 = startIndex Then
            Else
                'get metadata information
                docList = docList.Substring(startIndex + strFirstPart.Length)

                If docList.IndexOf(vbCrLf & "<li") = -1 Then
                    'There is no meta information.
                    Return
                End If

                docList = docList.Substring(docList.IndexOf(vbCrLf & "<li") - 1)
                docList = docList.Substring(1, docList.LastIndexOf(vbCrLf & "</ul>") - 1)

                While docList <> ""
                    Try
                        startIndex = docList.IndexOf(vbCrLf & "<li", 2)
                        If -1 = startIndex Then Exit While

                        'get metadata name
                        metadataName = docList.Substring(6, startIndex - 6)
                        metadataName = HttpUtility.HtmlDecode(metadataName.Trim())
                        'get next metadata string
                        docList = docList.Substring(startIndex + 2)
                        startIndex = docList.IndexOf(vbCrLf & "<li")

                        'get metadata value
                        If -1 = startIndex Then
                            'last one
                            startIndex = docList.IndexOf(vbCrLf & "</ul>")
                            If -1 = startIndex Then
                                If docList.StartsWith("<li>") Then
                                    metadataValue = docList.Substring(4)
                                Else
                                    metadataValue = docList
                                End If
                            Else
                                metadataValue = docList.Substring(4, startIndex - 4)
                            End If
                            docList = ""
                        Else
                            metadataValue = docList.Substring(4, startIndex - 4)
                            docList = docList.Substring(startIndex)
                        End If

                        If Not String.IsNullOrEmpty(metadataValue) Then
                            flag = metadataValue.Substring(0, 1)
                            If metadataValue.Length > 2 AndAlso metadataValue.ToString().Chars(2) = "|"c Then
                                metadataValue = HttpUtility.HtmlDecode(metadataValue.Substring(3))
                            End If
                        End If

                        If flag = "T" Then
                            length = metadataValue.Length - 6
                            If length < 0 Then
                                length = 0
                            End If
                            ' The shortened value is trimmed here as well as when it is stored, so
                            ' any trailing spaces exposed by the cut are removed.
                            metadataValue = metadataValue.ToString().Substring(0, length).Trim()
                        End If

                        metadataTable(metadataName.Trim()) = metadataValue.Trim()
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetMetadataValues", ex.Message)
                    End Try
                End While
            End If
        End Sub

        ''' <summary>
        ''' Parses the same way as the NameValueCollection overload of GetMetadataValues, but
        ''' locates the list by a meta_info marker inside a p element. SaveMetadata reads its reply
        ''' with it.
        ''' </summary>
        Private Sub GetMetadataValuesEx(ByVal docList As String, ByRef tableList As NameValueCollection)
            Dim flag As String
            Dim startIndex As Integer
            Dim strFirstPart As String = "<p>meta_info="
            tableList = New NameValueCollection()
            'start indicator of metadata information
            startIndex = docList.IndexOf(strFirstPart)
            Dim metadataName, metadataValue As String
            Dim length As Integer

            'no metadata information
            If -1 = startIndex Then
            Else
                'get metadata information
                docList = docList.Substring(startIndex + strFirstPart.Length)

                If docList.IndexOf(vbCrLf & "<li") = -1 Then
                    'There is no meta information.
                    Return
                End If
                docList = docList.Substring(docList.IndexOf(vbCrLf & "<li") - 1)
                docList = docList.Substring(1, docList.LastIndexOf(vbCrLf & "</ul>") - 1)

                While docList <> ""
                    Try
                        startIndex = docList.IndexOf(vbCrLf & "<li", 2)
                        If -1 = startIndex Then Exit While

                        'get metadata name
                        metadataName = docList.Substring(6, startIndex - 6)
                        metadataName = HttpUtility.HtmlDecode(metadataName)
                        'get next metadata string
                        docList = docList.Substring(startIndex + 2)
                        startIndex = docList.IndexOf(vbCrLf & "<li")

                        'get metadata value
                        If -1 = startIndex Then
                            'last one
                            startIndex = docList.IndexOf(vbCrLf & "</ul>")
                            If -1 = startIndex Then
                                If docList.StartsWith("<li>") Then
                                    metadataValue = docList.Substring(4)
                                Else
                                    metadataValue = docList
                                End If
                            Else
                                metadataValue = docList.Substring(4, startIndex - 4)
                            End If
                            docList = ""
                        Else
                            metadataValue = docList.Substring(4, startIndex - 4)
                            docList = docList.Substring(startIndex)
                        End If

                        If Not String.IsNullOrEmpty(metadataValue) Then
                            flag = metadataValue.Substring(0, 1)
                            If metadataValue.Length > 2 AndAlso metadataValue.ToString().Chars(2) = "|"c Then
                                metadataValue = HttpUtility.HtmlDecode(metadataValue.Substring(3))
                            End If
                        End If

                        If flag = "T" Then
                            length = metadataValue.Length - 6
                            If length < 0 Then
                                length = 0
                            End If
                            metadataValue = metadataValue.ToString().Substring(0, length)
                        End If

                        'set into tableList
                        tableList.Add(metadataName.Trim(), metadataValue.Trim())
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetMetadataValuesEx", ex.Message)
                    End Try
                End While
            End If
        End Sub

        ''' <summary>
        ''' Merges a meta_info list into tableList, creating the collection only when it is Nothing,
        ''' so the caller's existing keys survive unless the reply repeats them. Unlike the other
        ''' parsers, it HTML-decodes the whole value and keeps the type prefix, so a value stays as
        ''' SR|text. Literal backslash-r-backslash-n in S-flagged values becomes CRLF, and T-flagged
        ''' values are not shortened.
        ''' </summary>
        Private Sub ExtractingCollection(ByVal docList As String, ByRef tableList As NameValueCollection)
            Dim startIndex, nameLength, nextIndex As Integer
            Dim strFirstPart As String = "<li>meta_info="
            Dim metadataName, flag, metadataValue As String
            If tableList Is Nothing Then
                tableList = New NameValueCollection()
            End If

            'start indicator of metadata information
            startIndex = docList.IndexOf(strFirstPart)

            'no metadata information
            If -1 = startIndex Then
            Else
                'get metadata information
                docList = docList.Substring(startIndex + strFirstPart.Length)

                If docList.IndexOf(vbCrLf & "<li") = -1 Then
                    'There is no meta information.
                    Return
                End If

                docList = docList.Substring(docList.IndexOf(vbCrLf & "<li") - 1)
                docList = docList.Substring(1, docList.LastIndexOf(vbCrLf & "</ul>") - 1)

                While docList <> ""
                    Try
                        startIndex = docList.IndexOf(vbCrLf & "<li", 2)
                        If -1 = startIndex Then Exit While
                        nextIndex = startIndex + 2
                        nameLength = startIndex - 6
                        metadataName = String.Empty
                        flag = String.Empty
                        metadataValue = String.Empty
                        If startIndex >= 0 And nextIndex >= 0 And nameLength >= 0 And nameLength <= docList.Length Then
                            'get metadata name
                            metadataName = docList.Substring(6, nameLength)
                            metadataName = HttpUtility.HtmlDecode(metadataName)
                            'get next metadata string
                            docList = docList.Substring(nextIndex)
                            startIndex = docList.IndexOf(vbCrLf & "<li")

                            'get metadata value
                            If -1 = startIndex Then
                                'last one
                                startIndex = docList.IndexOf(vbCrLf & "</ul>")
                                If -1 = startIndex Then
                                    If docList.StartsWith("<li>") Then
                                        metadataValue = docList.Substring(4)
                                    Else
                                        metadataValue = docList
                                    End If
                                Else
                                    metadataValue = docList.Substring(4, startIndex - 4)
                                End If
                                docList = ""
                            Else
                                metadataValue = docList.Substring(4, startIndex - 4)
                                docList = docList.Substring(startIndex)
                            End If

                            If Not String.IsNullOrEmpty(metadataValue) Then
                                flag = metadataValue.Substring(0, 1)
                                If metadataValue.Length > 2 AndAlso metadataValue.ToString().Chars(2) = "|"c Then
                                    metadataValue = HttpUtility.HtmlDecode(metadataValue)
                                End If
                            End If

                            If flag = "S" Then
                                metadataValue = metadataValue.Replace("\r\n", vbCrLf)
                            End If

                            ' Both branches replace any existing value, so a repeated name keeps
                            ' its last value.
                            If tableList.AllKeys.Contains(metadataName.Trim()) Then
                                tableList(metadataName.Trim()) = metadataValue.Trim()
                            Else
                                tableList.[Set](metadataName.Trim(), metadataValue.Trim())
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetMetadataValuesAdv", ex.Message)
                    End Try
                End While
            End If
        End Sub

        ''' <summary>
        ''' Returns the trimmed text between the first name= in docList and the next less-than sign,
        ''' or an empty string when name= is absent. For msg=Access denied followed by a tag,
        ''' passing msg gives Access denied. The first occurrence wins, even when it is the tail of
        ''' a longer field name that appears earlier.
        ''' </summary>
        Private Function ExtractHtmlString(ByVal docList As String, ByVal invalue As String) As String
            Dim startIndex, endIndex As Integer
            Dim testString As String = invalue & "="
            startIndex = docList.IndexOf(testString)
            If -1 = startIndex Then
                Return ""
            Else
                ' Adding the name's length plus one moves the start past the equals sign.
                Dim incrementIndex As Integer = startIndex + invalue.Length + 1
                endIndex = docList.IndexOf("<", startIndex)
                Return docList.Substring(incrementIndex, endIndex - incrementIndex).Trim()
            End If
        End Function

        ''' <summary>
        ''' Presence test used by IsFrontPageEnabled. With con True it searches for name=, and with
        ''' False for the text alone. A match after position 0 returns the fixed text Element
        ''' found., a match at position 0 returns the text up to the next less-than sign, and no
        ''' match returns an empty string.
        ''' </summary>
        Private Function ExtractHtmlString(ByVal docList As String, ByVal invalue As String, ByVal con As Boolean) As String
            Dim endIndex, startIndex As Integer
            Dim testString As String
            Dim incrementIndex As Integer

            If con Then
                testString = invalue & "="
            Else
                testString = invalue
            End If

            startIndex = docList.IndexOf(testString)
            If -1 = startIndex Then
                Return ""
            Else
                incrementIndex = startIndex + invalue.Length + 1
                endIndex = docList.IndexOf("<", startIndex)

                If startIndex > 0 Then
                    Return "Element found."
                Else
                    Return docList.Substring(incrementIndex, endIndex - incrementIndex).Trim()
                End If
            End If
        End Function

        ''' <summary>
        ''' Builds the meta_info block for put document. Each entry becomes its URL-encoded name, a
        ''' semicolon and its encoded value, which should start with a three-character type prefix
        ''' such as SR|. Entries are joined by semicolons, and vti_author and vti_modifiedby set to
        ''' Environment.UserName always end the block. For example, vti_title with SW|Plan gives
        ''' meta_info=[vti_title;SW|Plan;vti_author;SR|user;vti_modifiedby;SR|user], with each part
        ''' encoded.
        ''' </summary>
        Private Function CreateMetadataPut(ByVal metadata As NameValueCollection) As String
            Dim first As Boolean = True
            Dim sb As StringBuilder = New StringBuilder()
            sb.Append("[")
            Dim name, metadataName As String

            If metadata IsNot Nothing Then
                For Each name In metadata.Keys
                    Try
                        metadataName = String.Empty
                        ' An empty value is sent as its name followed by an empty value. A
                        ' non-empty value shorter than three characters makes Substring throw, and
                        ' the empty catch below drops that entry without logging.
                        If Not String.IsNullOrEmpty(metadata(name)) Then
                            metadataName = HttpRequestManager.UrlEncode(metadata(name).Substring(0, 3)) & HttpRequestManager.UrlEncode(metadata(name).Substring(3))
                        End If

                        If first Then
                            first = False
                        Else
                            sb.Append(";")
                        End If
                        sb.Append(HttpRequestManager.UrlEncode(name) & ";" & metadataName)
                    Catch ex As Exception
                    End Try
                Next
            End If

            If Not first Then
                sb.Append(";")
            End If

            ' Backslashes in the user name are doubled before encoding. The author and modifier
            ' pair is appended whether or not the caller's metadata already holds those names.
            sb.Append("vti_author;SR|" & HttpRequestManager.UrlEncode(Environment.UserName.Replace("\", "\\")))
            sb.Append(";vti_modifiedby;SR|" & HttpRequestManager.UrlEncode(Environment.UserName.Replace("\", "\\")))
            sb.Append("]")
            Return "meta_info=" & sb.ToString()
        End Function

        ''' <summary>
        ''' Builds the meta_info block for set document meta-info. A value of exactly three
        ''' characters starting with T is sent unchanged. Any other value keeps its first letter,
        ''' gets R| as its next two characters and keeps its text from index 3, so SW|Plan is sent
        ''' as SR|Plan. Shorter values and Nothing values make the code throw, and the empty catch
        ''' drops them. The author and modifier pair is appended as in CreateMetadataPut.
        ''' </summary>
        Private Function BuildMetaParams(ByVal metadata As NameValueCollection) As String
            Dim first As Boolean = True
            Dim sb As StringBuilder = New StringBuilder()
            sb.Append("[")
            Dim name As String

            If metadata IsNot Nothing Then
                For Each name In metadata.Keys
                    Try
                        Dim metaPair As String
                        If metadata(name).StartsWith("T") AndAlso metadata(name).Length = 3 Then
                            metaPair = HttpRequestManager.UrlEncode(name) & ";" & HttpRequestManager.UrlEncode(metadata(name).Substring(0, 3)) & HttpRequestManager.UrlEncode(metadata(name).Substring(3))
                        Else
                            metaPair = HttpRequestManager.UrlEncode(name) & ";" & HttpRequestManager.UrlEncode(metadata(name).Substring(0, 1)) & "R|" & HttpRequestManager.UrlEncode(metadata(name).Substring(3))
                        End If

                        If first Then
                            first = False
                        Else
                            sb.Append(";")
                        End If
                        sb.Append(metaPair)
                    Catch ex As Exception
                    End Try
                Next
            End If

            If Not first Then
                sb.Append(";")
            End If

            sb.Append("vti_author;SR|" & HttpRequestManager.UrlEncode(Environment.UserName.Replace("\", "\\")))
            sb.Append(";vti_modifiedby;SR|" & HttpRequestManager.UrlEncode(Environment.UserName.Replace("\", "\\")))
            sb.Append("]")
            Return "meta_info=" & sb.ToString()
        End Function

        ''' <summary>
        ''' Exposes the credentials read at construction. ListVersDoc sends them on its request.
        ''' </summary>
        Public ReadOnly Property Credentials() As ICredentials
            Get
                Return networkCredentials
            End Get
        End Property

        ''' <summary>
        ''' Splits a list versions reply into one property table per version, in the order of the
        ''' reply. After the method echo is skipped, each pass jumps to the next document_name list
        ''' item and passes all the text from there to GetMetadataTable, which reads that entry's
        ''' meta_info list. ListVersions throws on a server error.
        ''' </summary>
        Public Function GetMetadataForVersions(ByVal webUrl As String, ByVal siteRelativeUrl As String) As List(Of Hashtable)
            Dim index As Integer
            Dim versionList As List(Of Hashtable) = New List(Of Hashtable)()
            Dim versionsText As String = ListVersions(webUrl, siteRelativeUrl)
            Dim versionData As Hashtable
            Dim docList As String = versionsText
            ' If the method echo is missing, IndexOf returns -1, and adding one keeps the whole
            ' text.
            docList = docList.Substring(docList.IndexOf("<p>method=") + 1)
            docList = docList.Substring(docList.IndexOf("<p"))
            While docList <> ""
                ' Starting the search at index 2 skips the document_name item the text currently
                ' begins with, so each pass moves on to the next entry.
                index = docList.IndexOf("<li>document_name=", 2)
                If index = -1 Then
                    Exit While
                End If
                docList = docList.Substring(index)
                versionData = New Hashtable()
                GetMetadataTable(docList, versionData)
                versionList.Add(versionData)
            End While
            Return versionList
        End Function

        ''' <summary>
        ''' Works like GetMetadataForVersions, but cuts each entry at its first
        ''' CRLF-plus-closing-ul, parses only that slice, and keys the table by its
        ''' vti_sourcecontrolversion value. Entries without that property are left out. A repeated
        ''' label makes Dictionary.Add throw; the error is logged and the loop moves on.
        ''' </summary>
        Public Function GetMetadataForVersionsEx(ByVal webUrl As String, ByVal siteRelativeUrl As String) As Dictionary(Of String, Hashtable)
            Dim index As Integer
            Dim versions As Dictionary(Of String, Hashtable) = New Dictionary(Of String, Hashtable)()
            Dim versionsText As String = ListVersions(webUrl, siteRelativeUrl)
            Dim versionData As Hashtable
            Dim docList As String = versionsText
            docList = docList.Substring(docList.IndexOf("<p>method=") + 1)
            docList = docList.Substring(docList.IndexOf("<p"))
            Dim versionLabel, versionText As String
            While docList <> ""
                Try
                    index = docList.IndexOf("<li>document_name=", 2)
                    If index = -1 Then
                        Exit While
                    End If
                    docList = docList.Substring(index)
                    index = docList.IndexOf(vbCrLf & "</ul>")
                    If index = -1 Then
                        Exit While
                    End If
                    versionText = docList.Substring(0, index)
                    ' Appending two closing ul tags rebuilds the framing GetMetadataTable expects:
                    ' its LastIndexOf trim removes the second tag, and the first one ends the last
                    ' value.
                    versionText &= vbCrLf & "</ul>" & vbCrLf & "</ul>"
                    versionData = New Hashtable()
                    GetMetadataTable(versionText, versionData)
                    versionLabel = CStr(versionData("vti_sourcecontrolversion"))
                    If versionLabel IsNot Nothing Then versions.Add(versionLabel, versionData)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetMetadataForVersionsEx", ex.Message)
                End Try
            End While
            Return versions
        End Function

        ''' <summary>
        ''' Parses the versions the same way as the two-argument overload.
        ''' </summary>
        Public Function GetMetadataForVersionsEx(ByVal webUrl As String, ByVal siteRelativeUrl As String, ByVal listGUID As String, ByVal itemID As Integer) As Dictionary(Of String, Hashtable)
            Dim index As Integer
            Dim versions As Dictionary(Of String, Hashtable) = New Dictionary(Of String, Hashtable)()
            Dim versionsText As String = ListVersions(webUrl, siteRelativeUrl)
            Dim versionData As Hashtable
            Dim docList As String = versionsText
            docList = docList.Substring(docList.IndexOf("<p>method=") + 1)
            docList = docList.Substring(docList.IndexOf("<p"))
            Dim versionLabel, versionText As String
            While docList <> ""
                Try
                    index = docList.IndexOf("<li>document_name=", 2)
                    If index = -1 Then
                        Exit While
                    End If
                    docList = docList.Substring(index)
                    index = docList.IndexOf(vbCrLf & "</ul>")
                    If index = -1 Then
                        Exit While
                    End If
                    versionText = docList.Substring(0, index)
                    versionText &= vbCrLf & "</ul>" & vbCrLf & "</ul>"
                    versionData = New Hashtable()
                    GetMetadataTable(versionText, versionData)
                    versionLabel = CStr(versionData("vti_sourcecontrolversion"))
                    If versionLabel IsNot Nothing Then versions.Add(versionLabel, versionData)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetMetadataForVersionsEx", ex.Message)
                End Try
            End While
            Return versions
        End Function

        ''' <summary>
        ''' Copies input into a new MemoryStream that is pre-sized to size and rewound. SetLength
        ''' zero-fills the stream up to size and writing starts at position 0, so the final length
        ''' is the larger of size and the bytes read. For size 100 and 60 bytes read, the last 40
        ''' bytes stay zero.
        ''' </summary>
        Public Shared Function CopyToMemory(ByVal input As Stream, ByVal size As Long) As MemoryStream
            Dim readBuffer() As Byte
            Dim count As Integer
            Dim output As MemoryStream = New MemoryStream()
            ' New Byte(8192) holds 8193 bytes, because VB array bounds are inclusive.
            readBuffer = New Byte(8192) {}
            output.SetLength(size)
            count = input.Read(readBuffer, 0, readBuffer.Length)
            While count > 0
                output.Write(readBuffer, 0, count)
                count = input.Read(readBuffer, 0, readBuffer.Length)
            End While
            output.Position = 0
            Return output
        End Function

        ''' <summary>
        ''' Returns the whole content of a seekable stream as a byte array. The stream is disposed
        ''' by the Using block, so the caller must not use it afterwards. The array is sized from
        ''' Length and filled from position 0 in 1024-byte reads.
        ''' </summary>
        Public Shared Function ToByteArray(ByVal contentStream As Stream) As Byte()
            Using source As Stream = contentStream
                Dim chunk() As Byte
                Dim bytesRead, offset As Integer
                Dim content() As Byte
                offset = 0
                content = New Byte(CInt(source.Length) - 1) {}
                chunk = New Byte(1023) {}
                source.Seek(0, SeekOrigin.Begin)
                bytesRead = source.Read(chunk, 0, 1024)
                While bytesRead > 0
                    Buffer.BlockCopy(chunk, 0, content, offset, bytesRead)
                    offset += bytesRead
                    bytesRead = source.Read(chunk, 0, 1024)
                End While
                Return content
            End Using
        End Function

        ''' <summary>
        ''' Returns the parsed location defaults document for list, or Nothing after logging when
        ''' the download or the XML parse fails.
        ''' </summary>
        Public Function FetchDefaults(ByVal list As SPList) As XmlDocument
            Dim defaultsXml As XmlDocument = New XmlDocument()
            Try
                FetchLocationBasedDefaults(list.AbsoluteUrl, defaultsXml)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "FetchDefaults", ex.Message, list.AbsoluteUrl)
                defaultsXml = Nothing
            End Try
            Return defaultsXml
        End Function

        ''' <summary>
        ''' Reads a date-time string by fixed positions: year from characters 0-3, month 5-6, day
        ''' 8-9, hour 11-12, minute 14-15 and second 17-18, without checking the separators. If that
        ''' fails, it tries DateTime.Parse with cultureInfo, and if that also fails it returns the
        ''' current time. The caller therefore never sees a parse failure.
        ''' </summary>
        Public Shared Function GetDateObject(ByVal objDate As Object, ByVal cultureInfo As CultureInfo) As DateTime
            Dim dateText As String = objDate.ToString()
            Dim result As DateTime = DateTime.Now
            Try
                Dim dayValue, hourValue, minuteValue, monthValue, secondValue As Integer
                Dim yearValue As Integer = CInt(dateText.Substring(0, 4))
                monthValue = CInt(dateText.Substring(5, 2))
                dayValue = CInt(dateText.Substring(8, 2))
                hourValue = CInt(dateText.Substring(11, 2))
                minuteValue = CInt(dateText.Substring(14, 2))
                secondValue = CInt(dateText.Substring(17, 2))
                result = New DateTime(yearValue, monthValue, dayValue, hourValue, minuteValue, secondValue)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetDateObject1", ex.Message)
                Try
                    result = DateTime.Parse(dateText, cultureInfo)
                Catch ex2 As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetDateObject2", ex.Message)
                    result = DateTime.Now
                End Try
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Streams fileUrl into writer through the direct GET overload of MakePost. That overload
        ''' logs and returns False on failure instead of throwing, and the result is discarded here,
        ''' so the caller gets no failure signal.
        ''' </summary>
        Public Sub DownloadContent(ByVal fileUrl As String, ByVal writer As BinaryWriter)
            Try
                MakePost(fileUrl, writer)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "DownloadNonSharePointDocuments", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Fetches properties for selected versions of one list item through owssvr.dll XML
        ''' queries, one request per version, keying each result by V plus the version label. Labels
        ''' starting with @ get a Nothing entry without a request, a failed query gets an empty
        ''' table, and a successful one gets a table from GetInternalNameForMetadata. An exception
        ''' is logged and ends the loop, and the entries gathered so far are returned.
        ''' </summary>
        Public Function GetMetadataForVersionsByUrlRpc(ByVal webURL As String, ByVal listID As String, ByVal itemID As String, ByVal relativeUrl As String, ByVal versionIDs As List(Of String)) As Dictionary(Of String, Hashtable)
            Dim inputParams As NameValueCollection = New NameValueCollection()
            Dim versions As Dictionary(Of String, Hashtable) = New Dictionary(Of String, Hashtable)()
            Dim versionID As String
            Dim result, retryAllFolders As Boolean
            Dim rowDocument As XmlDocument
            Dim rowNodes As XmlNodeList
            Dim versionDocument As XmlDocument
            Dim versionData As Hashtable
            Try
                ' A blank relativeUrl becomes *, which queries all folders and skips the retry
                ' below.
                If String.IsNullOrWhiteSpace(relativeUrl) Then relativeUrl = "*"
                ' RequestFormatUrl writes this first pair as the web URL followed directly by
                ' /_vti_bin/owssvr.dll?, which forms the base of the GET.
                inputParams.Add(webURL, "/_vti_bin/owssvr.dll?")
                inputParams.Add("Cmd", "Display")
                inputParams.Add("List", listID)
                inputParams.Add("Query", "*")
                inputParams.Add("RootFolder", relativeUrl)
                inputParams.Add("IncludeVersions", "TRUE")
                inputParams.Add("XMLDATA", "TRUE")
                inputParams.Add("FilterField1", "ID")
                inputParams.Add("FilterValue1", itemID)
                inputParams.Add("FilterField2", "_UIVersionString")
                For Each versionID In versionIDs
                    ' A label such as @3 is stored as V@3 with Nothing as its table.
                    If versionID.StartsWith("@") Then
                        versions.Add("V" & versionID, Nothing)
                    Else
                        inputParams.Set("FilterValue2", versionID)
                        result = MakeUrlRpcPost(webURL, inputParams)
                        retryAllFolders = False
                        ' A folder-scoped query that fails or returns no z:row elements is
                        ' repeated with RootFolder *. After that change, RootFolder stays * for
                        ' the remaining versions.
                        If result And Not relativeUrl = "*" Then
                            Using rowReader As StringReader = New StringReader(urlRpcResponse)
                                rowDocument = New XmlDocument()
                                rowDocument.XmlResolver = Nothing
                                rowDocument.Load(rowReader)
                                rowNodes = rowDocument.GetElementsByTagName("z:row")
                                retryAllFolders = rowNodes.Count = 0
                            End Using
                        Else
                            retryAllFolders = Not relativeUrl = "*"
                        End If
                        If retryAllFolders Then
                            inputParams.Set("RootFolder", "*")
                            result = MakeUrlRpcPost(webURL, inputParams)
                        End If
                        If result Then
                            Using metadataReader As StringReader = New StringReader(urlRpcResponse)
                                versionDocument = New XmlDocument()
                                versionDocument.XmlResolver = Nothing
                                versionDocument.Load(metadataReader)
                                versionData = New Hashtable()
                                GetInternalNameForMetadata(versionDocument, versionData)
                                ' Dictionary.Add throws if versionIDs repeats a label, and the
                                ' outer catch then ends the loop.
                                versions.Add("V" & versionID, versionData)
                            End Using
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetMetadataForVersionsByUrlRpc", "Empty metadata table added")
                            versions.Add("V" & versionID, New Hashtable())
                        End If
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetMetadataForVersionsByUrlRpc", ex.Message, ex.StackTrace)
            End Try
            Return versions
        End Function

        ''' <summary>
        ''' Reads one list item's properties through an owssvr.dll XML query filtered on ID. It
        ''' queries within relativeUrl first and then, if that fails or finds no row, across all
        ''' folders. metadata is replaced with a new table filled by GetInternalNameForMetadata.
        ''' Errors are logged rather than thrown, and the result is True only when more than one
        ''' property was read.
        ''' </summary>
        Public Function GetDocsMetaInfoByUrlRPC(ByVal siteUrl As String, ByVal listGUID As String, ByVal relativeUrl As String, ByVal itemID As Integer, ByVal query As String, ByRef metadata As Hashtable) As Boolean
            Dim inputParams As NameValueCollection
            Dim result, retryAllFolders As Boolean
            Dim rowDocument As XmlDocument
            Dim rowNodes As XmlNodeList
            Dim metadataDocument As XmlDocument
            Try
                inputParams = New NameValueCollection()
                metadata = New Hashtable()
                If String.IsNullOrWhiteSpace(relativeUrl) Then relativeUrl = "*"
                inputParams.Add(siteUrl, "/_vti_bin/owssvr.dll?")
                inputParams.Add("Cmd", "Display")
                inputParams.Add("List", listGUID)
                inputParams.Add("Query", query)
                inputParams.Add("FilterField1", "ID")
                inputParams.Add("FilterValue1", CStr(itemID))
                inputParams.Add("RootFolder", relativeUrl)
                inputParams.Add("XMLDATA", "TRUE")
                result = MakeUrlRpcPost(siteUrl, inputParams)
                retryAllFolders = False
                If result And Not relativeUrl = "*" Then
                    Using rowReader As StringReader = New StringReader(urlRpcResponse)
                        rowDocument = New XmlDocument()
                        rowDocument.XmlResolver = Nothing
                        rowDocument.Load(rowReader)
                        rowNodes = rowDocument.GetElementsByTagName("z:row")
                        retryAllFolders = rowNodes.Count = 0
                    End Using
                Else
                    retryAllFolders = Not relativeUrl = "*"
                End If
                If retryAllFolders Then
                    inputParams.Set("RootFolder", "*")
                    result = MakeUrlRpcPost(siteUrl, inputParams)
                End If
                If result Then
                    Using metadataReader As StringReader = New StringReader(urlRpcResponse)
                        metadataDocument = New XmlDocument()
                        metadataDocument.XmlResolver = Nothing
                        metadataDocument.Load(metadataReader)
                        GetInternalNameForMetadata(metadataDocument, metadata)
                    End Using
                Else
                    ' The thrown message is caught just below and logged. metadata stays empty, so
                    ' the method returns False.
                    Throw New Exception(responseText)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetDocsMetaInfoByUrlRPC", ex.Message)
            End Try
            Return metadata.Count > 1
        End Function
    End Class
End Namespace
