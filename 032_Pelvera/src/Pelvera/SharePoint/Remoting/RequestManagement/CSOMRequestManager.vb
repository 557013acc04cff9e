' Carries out SharePoint document operations through the client object model: reading file
' content, uploading, checking in and out, undoing a checkout, deleting, and setting list item
' fields. Every method opens its own ClientContext from an HttpRequestManager, queues work on it,
' sends that work with ExecuteQuery or a direct binary call, and disposes the context before it
' returns. The writer overload of OpenBinaryDirect gets its context from the manager given to the
' constructor; the other methods get theirs from web.RequestManager. No context or file object is
' kept between calls, so the methods don't depend on each other's order. Failures are handled
' three ways: the download methods log and return False or Nothing; the upload, check-in,
' check-out, undo and delete methods log and throw a new Exception that carries only a message;
' and the metadata update logs, fills errorString and returns False.
Imports Pelvera.Windows.Application
Imports System.Net
Imports System.DirectoryServices.AccountManagement
Imports System.IO
Imports System.Collections.Specialized
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.IdentityModel.Tokens
Imports System.Collections.Generic
Imports Microsoft.SharePoint.Client
Imports Microsoft.VisualBasic.CallType
Imports Microsoft.SharePoint


Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class CSOMRequestManager
        Private m_IsDisposed As Boolean = False
        ''' <summary>
        ''' Set once in the constructor. Only the writer overload of OpenBinaryDirect uses it, both
        ''' to build its context and to supply Provider and RefreshContext for the 403 retry.
        ''' </summary>
        Private m_HttpRequestManager As HttpRequestManager

        ''' <summary>
        ''' Every field below holds the one instance passed in. Assigning a new manager to one field
        ''' later would not change the others.
        ''' </summary>
        Friend Sub New(ByVal httpManager As HttpRequestManager)
            m_HttpRequestManager = httpManager
            ' The other CSOMRequestManager files read the same manager under these names.
            _parentHttpRequestManager = httpManager
            _contextManager = httpManager
            _versionsManager = httpManager
            _httpRequestManager = httpManager
        End Sub

        ''' <summary>
        ''' Checks that the file exists by loading it, then opens a direct binary download and
        ''' copies it to writer chunk by chunk. Returns True on success, and also when writer is
        ''' Nothing (the download is opened but not read). Any failure, including a failed retry, is
        ''' logged and gives False; nothing is thrown to the caller.
        ''' </summary>
        Friend Function OpenBinaryDirect(ByVal web As SPWeb, ByVal docUrl As String, ByVal writer As BinaryWriter) As Boolean
            ' Declared outside the Try so the Finally can dispose it whichever way the Try ends.
            Dim stream As Stream = Nothing
            Using clientContext As ClientContext = Me.m_HttpRequestManager.CreateClientContext(web.Url)
                Try
                    ' Only queues the request. A wrong or missing URL surfaces at ExecuteQuery.
                    ' Unlike the other methods, docUrl is used here without adding a leading "/".
                    Dim rawfile As Microsoft.SharePoint.Client.File = clientContext.Web.GetFileByServerRelativeUrl(docUrl)
                    Try
                        clientContext.Load(rawfile)
                        clientContext.ExecuteQuery()
                    Catch ex As Net.WebException
                        ' A second attempt is made only for a 403 under the federated provider,
                        ' after the manager refreshes its context. Other web errors, and a failed
                        ' retry, go to the outer Catch and the method returns False.
                        If ex.Response IsNot Nothing AndAlso CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden AndAlso Me.m_HttpRequestManager.Provider = StsProvider.Federated Then
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "OpenBinaryDirect", "Retry", DateTime.Now)
                            Me.m_HttpRequestManager.RefreshContext()
                            ' The retry reuses the same clientContext and rawfile objects that
                            ' were created before RefreshContext was called.
                            clientContext.Load(rawfile)
                            clientContext.ExecuteQuery()
                        Else
                            Throw
                        End If

                    End Try
                    ' rawfile.Context is the same clientContext, cast back to its type.
                    ' OpenBinaryDirect makes its own HTTP request, so no ExecuteQuery is needed
                    ' before reading fileInfo.Stream.
                    Dim fileInfo As FileInformation = Microsoft.SharePoint.Client.File.OpenBinaryDirect(CType(rawfile.Context, ClientContext), docUrl)
                    stream = fileInfo.Stream
                    If writer IsNot Nothing Then
                        ' VB array bounds are inclusive, so buff(4096) holds 4097 bytes.
                        Dim buff(4096) As Byte
                        Dim bytesRead As Integer = stream.Read(buff, 0, buff.Length)
                        ' The loop ends when Read returns 0 at end of stream. For a 10,000-byte
                        ' file, the reads return 4097, 4097, 1806 and then 0, so three writes are
                        ' made.
                        While (bytesRead > 0)
                            writer.Write(buff, 0, bytesRead)
                            ' Flushing after every chunk pushes each piece to the writer's
                            ' underlying stream at once, not only at the end.
                            writer.Flush()
                            Array.Clear(buff, 0, buff.Length)
                            bytesRead = stream.Read(buff, 0, buff.Length)
                        End While
                    End If
                    ' The Finally still runs after this Return, so the download stream is closed
                    ' before the Using disposes the context.
                    Return True

                Catch ex As Exception
                    ' Only the message and docUrl are logged; the exception's type and stack trace
                    ' are not kept.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "OpenBinaryDirect", ex.Message, docUrl)
                    Return False
                Finally
                    If stream IsNot Nothing Then stream.Dispose()
                End Try
            End Using

        End Function

        ''' <summary>
        ''' Reads the whole file into a new MemoryStream and returns it rewound to position 0. The
        ''' caller owns that stream. The context comes from web.RequestManager, and there is no 403
        ''' retry. On any failure inside the Try the method logs and returns Nothing.
        ''' </summary>
        Friend Function OpenBinaryDirect(ByVal web As SPWeb, ByVal docUrl As String) As Stream

            Dim stream As Stream = Nothing
            Dim returnStream As MemoryStream = Nothing

            ' Created outside the Try, so an exception from CreateClientContext reaches the caller
            ' directly instead of being logged and turned into Nothing.
            Dim clientContext As ClientContext = web.RequestManager.CreateClientContext(web.Url)
            Try

                Dim rawfile As Microsoft.SharePoint.Client.File = clientContext.Web.GetFileByServerRelativeUrl(docUrl)
                clientContext.Load(rawfile)
                clientContext.ExecuteQuery()
                Dim fileInfo As FileInformation = Microsoft.SharePoint.Client.File.OpenBinaryDirect(clientContext, docUrl)
                clientContext.ExecuteQuery()
                stream = fileInfo.Stream
                returnStream = New MemoryStream()
                ' 64 * 1024 - 1 = 65535 as the upper bound gives exactly 65536 bytes per read.
                Dim buffer As Byte() = New Byte((64 * 1024) - 1) {}
                ' fileInfo.Stream is the same object as stream, which the Finally disposes.
                Dim bytesRead As Integer = fileInfo.Stream.Read(buffer, 0, buffer.Length)

                Do While bytesRead > 0
                    returnStream.Write(buffer, 0, bytesRead)
                    bytesRead = fileInfo.Stream.Read(buffer, 0, buffer.Length)
                Loop
                ' Without the rewind, the returned stream would sit at its end and the caller's
                ' first Read would return 0.
                returnStream.Seek(0, SeekOrigin.Begin)
                ' The Finally disposes the source stream and the context before the caller gets
                ' control. The returned MemoryStream is a separate in-memory copy, so it is not
                ' affected.
                Return returnStream

            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "OpenBinaryDirect", ex.Message, docUrl)
            Finally
                If stream IsNot Nothing Then stream.Dispose()

                If (clientContext IsNot Nothing) Then
                    clientContext.Dispose()
                End If
            End Try

            ' Reached only after the Catch has logged a failure.
            Return Nothing

        End Function

        ''' <summary>
        ''' Returns the FileInformation itself instead of copying its content. The Using disposes
        ''' the context as the Return leaves the block. On failure it logs under a tag of its own,
        ''' so these entries can be told apart from the other OpenBinaryDirect entries, and returns
        ''' Nothing.
        ''' </summary>
        Friend Function OpenBinaryDirectNew(ByVal web As SPWeb, ByVal docUrl As String) As FileInformation
            Dim stream As Stream = Nothing
            Dim returnStream As MemoryStream = Nothing
            Using clientContext As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                Try
                    Dim rawfile As Microsoft.SharePoint.Client.File = clientContext.Web.GetFileByServerRelativeUrl(docUrl)
                    clientContext.Load(rawfile)
                    clientContext.ExecuteQuery()
                    Dim fileInfo As FileInformation = Microsoft.SharePoint.Client.File.OpenBinaryDirect(clientContext, docUrl)
                    clientContext.ExecuteQuery()
                    Return fileInfo

                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "OpenBinaryDirect-fileinfo", ex.Message, docUrl)
                End Try
            End Using
            Return Nothing
        End Function

        ''' <summary>
        ''' Adds the content to the root folder of the list with the given listId, replacing any
        ''' file at the same URL. It returns True on success and never returns False: every failure
        ''' is logged and rethrown as a plain Exception whose message is the most specific text
        ''' available. siteUrl appears only in the log entries.
        ''' </summary>
        Friend Function UploadDocumentCSOM(ByVal web As SPWeb, ByVal siteUrl As String, ByVal stream As Stream, ByVal docurl As String, ByVal listId As Guid, ByVal nvc As NameValueCollection, ByRef documentGuid As String, ByRef documentFolder As String, Optional modifiedBy As String = "") As Boolean

            Dim clientContext As ClientContext = web.RequestManager.CreateClientContext(web.Url)
            Try

                ' For example, "Shared Documents/a.docx" becomes "/Shared Documents/a.docx", while
                ' "/a.docx" is left as it is.
                If docurl.StartsWith("/") = False Then
                    docurl = "/" + docurl
                End If
                Dim fileCreationInformation As New FileCreationInformation()
                ' Content is a byte array, so the whole file is held in memory and sent as part of
                ' the ExecuteQuery request.
                fileCreationInformation.Content = ReadFully(stream)
                fileCreationInformation.Url = docurl
                fileCreationInformation.Overwrite = True
                ' GetById only queues the lookup; an unknown listId surfaces as a ServerException
                ' at ExecuteQuery.
                Dim uploadList As List = clientContext.Web.Lists.GetById(listId)
                Dim uploadFile As Microsoft.SharePoint.Client.File = uploadList.RootFolder.Files.Add(fileCreationInformation)
                clientContext.Load(uploadFile)
                clientContext.ExecuteQuery()
                Return True


            Catch ex As Microsoft.SharePoint.Client.ServerException
                ' Prefers ServerErrorValue as the message when the server supplied one, and falls
                ' back to ex.Message.
                If (ex.ServerErrorValue Is Nothing = False) Then
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOmRequestManager", "UploadDocumentCSOM- new file", siteUrl, docurl, ex.Message, ex.ServerErrorValue)
                    Throw New Exception(ex.ServerErrorValue)
                Else
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UploadDocumentCSOM-new file2", siteUrl, docurl, ex.Message)
                    Throw New Exception(ex.Message)
                End If
            Catch ex As Net.WebException
                If Not ex.Response Is Nothing Then
                    Dim errString As String
                    ' Reads the response body as text so the server's own error description can
                    ' become the thrown message. The Using blocks close both the reader and the
                    ' response.
                    Using resp As HttpWebResponse = CType(ex.Response, HttpWebResponse)
                        Using myReader As StreamReader = New StreamReader(resp.GetResponseStream())
                            errString = myReader.ReadToEnd()
                        End Using
                    End Using
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UploadDocumentCSOM-web ex", siteUrl, docurl, ex.Message)

                    ' An empty body falls back to the exception's own message.
                    If String.IsNullOrEmpty(errString) = True Then
                        Throw New Exception(ex.Message)
                    Else
                        Throw New Exception(errString)
                    End If
                Else
                    Throw New Exception(ex.Message)
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UploadDocumentCSOM-ex", siteUrl, docurl, ex.Message)
                Throw New Exception(ex.Message)
            Finally

                ' Runs even after one of the Throws above, so the context is always disposed.
                If (clientContext IsNot Nothing) Then
                    clientContext.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Queues a check-in with the given comment and type and sends it. The error is kept in
        ''' error1 and thrown only after the Finally has disposed the context. The caller therefore
        ''' gets True or an Exception holding only the message, never False.
        ''' </summary>
        Friend Function CheckInDocumentCSOM(ByVal web As SPWeb, ByVal siteUrl As String, ByVal docUrl As String, ByVal comment As String, ByVal checkInType As CheckinType) As Boolean
            Dim success As Boolean = True
            Dim error1 As String = String.Empty
            Dim serverRelativeUrl As String = String.Empty
            Dim oFile As Microsoft.SharePoint.Client.File = Nothing
            Dim clientContext As ClientContext = Nothing

            Try
                ' Created inside the Try here, so a failure to build the context is logged and
                ' rethrown like any other. The log then shows an empty URL, because
                ' serverRelativeUrl is still String.Empty.
                clientContext = web.RequestManager.CreateClientContext(web.Url)
                ' IIf evaluates both branches, so the prefixed string is always built. A Nothing
                ' docUrl throws here and is reported through the Catch.
                serverRelativeUrl = CStr(IIf(docUrl.StartsWith("/"), docUrl, "/" + docUrl))
                oFile = clientContext.Web.GetFileByServerRelativeUrl(serverRelativeUrl)
                oFile.CheckIn(comment, checkInType)
                clientContext.ExecuteQuery()
            Catch ex As Exception
                error1 = ex.Message
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CheckIn", serverRelativeUrl, ex.Message)
                success = False
            Finally

                If (clientContext IsNot Nothing) Then
                    clientContext.Dispose()
                End If
            End Try

            ' The original exception type and stack are replaced by a new Exception carrying only
            ' the saved message.
            If Not success Then
                Throw New Exception(error1)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Follows the same pattern as the check-in: queue CheckOut, send it, dispose the context,
        ''' then throw the saved message on failure or return True.
        ''' </summary>
        Friend Function CheckOutDocumentCSOM(ByVal web As SPWeb, ByVal docUrl As String) As Boolean
            Dim success As Boolean = True
            Dim error1 As String = String.Empty
            Dim serverRelativeUrl As String = String.Empty
            Dim oFile As Microsoft.SharePoint.Client.File = Nothing
            Dim clientContext As ClientContext = Nothing
            Try
                clientContext = web.RequestManager.CreateClientContext(web.Url)
                serverRelativeUrl = CStr(IIf(docUrl.StartsWith("/"), docUrl, "/" + docUrl))
                oFile = clientContext.Web.GetFileByServerRelativeUrl(serverRelativeUrl)
                oFile.CheckOut()
                clientContext.ExecuteQuery()
            Catch ex As Exception
                success = False
                error1 = ex.Message
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CheckOut", serverRelativeUrl, ex.Message)
            Finally

                If (clientContext IsNot Nothing) Then
                    clientContext.Dispose()
                End If
            End Try

            If Not success Then
                Throw New Exception(error1)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Follows the check-in pattern with UndoCheckOut. success is still True whenever the final
        ''' Return is reached.
        ''' </summary>
        Friend Function UndoCheckoutDocumentCSOM(ByVal web As SPWeb, ByVal docUrl As String) As Boolean
            Dim success As Boolean = True
            Dim error1 As String = String.Empty
            Dim serverRelativeUrl As String = String.Empty
            Dim oFile As Microsoft.SharePoint.Client.File = Nothing
            Dim clientContext As ClientContext = Nothing
            Try
                clientContext = web.RequestManager.CreateClientContext(web.Url)
                serverRelativeUrl = CStr(IIf(docUrl.StartsWith("/"), docUrl, "/" + docUrl))
                oFile = clientContext.Web.GetFileByServerRelativeUrl(serverRelativeUrl)
                oFile.UndoCheckOut()
                clientContext.ExecuteQuery()
            Catch ex As Exception
                success = False
                error1 = ex.Message
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UndoCheckOut", serverRelativeUrl, ex.Message)
            Finally

                If (clientContext IsNot Nothing) Then
                    clientContext.Dispose()
                End If
            End Try

            If Not success Then
                Throw New Exception(error1)
            End If
            Return success
        End Function

        ''' <summary>
        ''' Follows the check-in pattern with DeleteObject, which only takes effect when
        ''' ExecuteQuery sends it.
        ''' </summary>
        Friend Function DeleteCSOM(ByVal web As SPWeb, ByVal docUrl As String) As Boolean
            Dim success As Boolean = True
            Dim error1 As String = String.Empty
            Dim serverRelativeUrl As String = String.Empty
            Dim oFile As Microsoft.SharePoint.Client.File = Nothing
            Dim clientContext As ClientContext = Nothing
            Try
                clientContext = web.RequestManager.CreateClientContext(web.Url)
                serverRelativeUrl = CStr(IIf(docUrl.StartsWith("/"), docUrl, "/" + docUrl))
                oFile = clientContext.Web.GetFileByServerRelativeUrl(serverRelativeUrl)
                oFile.DeleteObject()
                clientContext.ExecuteQuery()
            Catch ex As Exception
                success = False
                error1 = ex.Message
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "DeleteCSOM", serverRelativeUrl, ex.Message)
            Finally

                If (clientContext IsNot Nothing) Then
                    clientContext.Dispose()
                End If
            End Try

            If Not success Then
                Throw New Exception(error1)
            End If
            Return success
        End Function


        ''' <summary>
        ''' Uploads through SaveBinaryDirect to the normalized URL, overwriting any existing file.
        ''' The caller's stream is closed and disposed in every case, success or failure, so it must
        ''' not be used afterwards. Failures are logged, reduced to one message, and thrown after
        ''' cleanup. Otherwise the method returns True.
        ''' </summary>
        Friend Function UploadDocumentCSOM(ByVal web As SPWeb, ByVal siteUrl As String, ByVal stream As Stream, ByVal docurl As String, ByVal nvc As NameValueCollection, ByRef documentGuid As String, ByRef documentFolder As String, Optional modifiedBy As String = "") As Boolean

            Dim success As Boolean = True
            Dim error1 As String = String.Empty
            Dim serverRelativeUrl As String = String.Empty
            Dim stream1 As Stream = Nothing

            Dim clientContext As ClientContext = Nothing
            Try
                ' Kept in a local set inside the Try so the Finally closes exactly the stream that
                ' was handed in.
                stream1 = stream
                serverRelativeUrl = CStr(IIf(docurl.StartsWith("/"), docurl, "/" + docurl))
                clientContext = web.RequestManager.CreateClientContext(web.Url)
                ' SaveBinaryDirect sends the content in its own request, so no ExecuteQuery
                ' follows. The final True allows an existing file to be overwritten.
                Microsoft.SharePoint.Client.File.SaveBinaryDirect(clientContext, serverRelativeUrl, stream1, True)
            Catch ex As Microsoft.SharePoint.Client.ServerException
                If (ex.ServerErrorValue Is Nothing = False) Then
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UploadDocumentCSOM", "Server Exception", siteUrl, serverRelativeUrl, ex.Message, ex.ServerErrorValue)
                    error1 = ex.ServerErrorValue
                Else
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UploadDocumentCSOM", "Server Exception", siteUrl, serverRelativeUrl, ex.Message)
                    error1 = ex.Message
                End If
                success = False
            Catch ex As Net.WebException
                ' Starts from the exception's message and switches to the response body only when
                ' the body has text.
                error1 = ex.Message
                If Not ex.Response Is Nothing Then
                    Dim errString As String
                    Using resp As HttpWebResponse = CType(ex.Response, HttpWebResponse)
                        Using myReader As StreamReader = New StreamReader(resp.GetResponseStream())
                            errString = myReader.ReadToEnd()
                        End Using
                    End Using
                    If String.IsNullOrEmpty(errString) = False Then
                        error1 = errString
                    End If
                End If
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UploadDocumentCSOM", "WebException", siteUrl, serverRelativeUrl, error1)
                success = False
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UploadDocumentCSOM", "CommonException", siteUrl, serverRelativeUrl, ex.Message)
                error1 = ex.Message
                success = False
            Finally
                If (clientContext IsNot Nothing) Then
                    clientContext.Dispose()
                End If
                ' Closes the caller's stream even when the upload succeeded.
                If (stream1 IsNot Nothing) Then
                    stream1.Close()
                    stream1.Dispose()
                End If
            End Try

            If Not success Then
                Throw New Exception(error1)
            End If
            Return success

        End Function

        ''' <summary>
        ''' Sets fields on the list item of the file at docUrl and returns True, or returns False
        ''' with errorString filled. It never throws. Keys that must not be written are first
        ''' removed from the caller's own collection, so the caller sees those removals afterwards.
        ''' If nvc is Nothing, or has no keys left after the removals, no request is made and the
        ''' method returns True.
        ''' </summary>
        Friend Function UpdateFolderMetadataCSOM(ByVal web As SPWeb, ByVal docUrl As String, ByVal nvc As NameValueCollection, ByRef errorString As String) As Boolean
            Dim success As Boolean = True
            Dim clientContext As ClientContext = Nothing
            Dim serverRelativeUrl As String = String.Empty
            Dim oFile As Microsoft.SharePoint.Client.File = Nothing
            Dim item As ListItem = Nothing
            Try

                If Not nvc Is Nothing Then
                    ' Remove does nothing for a key that is absent, so each of these lines is
                    ' harmless when the key isn't present.
                    nvc.Remove("FSObjType")
                    nvc.Remove("BaseName")
                    nvc.Remove("PreviewOnForm")
                    nvc.Remove("FileType")
                    nvc.Remove("ImageSize")
                    nvc.Remove("Merge")
                    nvc.Remove("ReLink")
                    nvc.Remove("ContentType")
                    nvc.Remove("DocIcon")
                    nvc.Remove("_ModerationStatus")
                    nvc.Remove("ID")
                    ' The context is created only when there is something to write, so the
                    ' early-exit case needs no disposal.
                    If nvc.Count > 0 Then
                        clientContext = web.RequestManager.CreateClientContext(web.Url)
                        serverRelativeUrl = CStr(IIf(docUrl.StartsWith("/"), docUrl, "/" + docUrl))
                        oFile = clientContext.Web.GetFileByServerRelativeUrl(serverRelativeUrl)
                        ' ListItemAllFields is the list item behind the file; nothing is loaded
                        ' before the fields are set.
                        item = oFile.ListItemAllFields
                        For Each key As String In nvc.Keys
                            ' Keys with Nothing or empty values are skipped, so a field can't be
                            ' cleared this way. For {"Title":"Q3", "ID":"7", "Owner":""}, ID was
                            ' removed above, Owner is skipped here, and only Title is sent. A key
                            ' added several times yields its values joined by commas.
                            If Not String.IsNullOrEmpty(nvc.Item(key)) Then
                                item.Item(key) = nvc.Item(key)
                            End If
                        Next
                        item.Update()
                        ' Update and every field value reach the server together in this single
                        ' ExecuteQuery.
                        clientContext.ExecuteQuery()
                    End If
                End If
            Catch ex As Microsoft.SharePoint.Client.ServerException
                ' Uses the server's own error value for errorString when one was supplied, and
                ' otherwise the exception's message.
                If ex.ServerErrorValue Is Nothing = False Then
                    errorString = ex.ServerErrorValue
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UpdateFolderMetadataCSOM", "Fields could not be updated", ex.Message, ex.ServerErrorValue)
                Else
                    errorString = ex.Message
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UpdateFolderMetadataCSOM", "Fields could not be updated", ex.Message)
                End If
                success = False
            Catch ex As Exception
                errorString = ex.Message
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UpdateFolderMetadataCSOM", "Fields could not be updated", ex.Message)
                success = False
            Finally
                ' The context is Nothing when no request was made, so this check also covers the
                ' early-exit case.
                If (clientContext IsNot Nothing) Then
                    clientContext.Dispose()
                End If
            End Try
            Return success
        End Function

        Friend Function GetFileAndFolderSizeCSOM(ByVal web As SPWeb, ByVal docUrl As String, ByRef fileCount As Int32, ByRef folderCount As Int32) As Boolean

        End Function


    End Class
End Namespace
