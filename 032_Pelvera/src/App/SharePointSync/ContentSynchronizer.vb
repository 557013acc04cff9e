' Copies file content between a SharePoint site and local streams using the client object model.
' Each method opens its own ClientContext for the site URL inside a Using block. Failures are
' logged to the active error log instead of being thrown, and the method returns False or Nothing.
' DownloadFile takes its context from the connection given to the constructor and can refresh a
' federated sign-in once. The other methods take their context from the site's own Connection.
' Reads go through OpenBinaryDirect and writes through SaveBinaryDirect.
Imports System.Net
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application

Namespace App.SharePointSync
    Partial Public Class ContentSynchronizer

        Private _hasRetried As Boolean = False
        ''' <summary>
        ''' Supplies the contexts for DownloadFile, and its Mode and ReloadFederatedContext drive
        ''' the 403 retry there.
        ''' </summary>
        Private _contextProvider As SharePointConnection
        Private _hasFailed As Boolean = False

        Friend Sub New(ByVal connection As SharePointConnection)
            _contextProvider = connection
        End Sub

        ''' <summary>
        ''' Writes the content of a file to the given writer
        ''' </summary>
        ''' <param name="context">Site of the file</param>
        ''' <param name="uri">server relative uri of file</param>
        ''' <param name="stream">Writer that receives the file content</param>
        ''' <returns>True if the file was read</returns>
        Friend Function DownloadFile(ByVal context As SiteManagement.SharePointWeb, ByVal uri As String, ByVal stream As IO.BinaryWriter) As Boolean
            Dim _fileStream As IO.Stream = Nothing
            Using ctx As ClientContext = _contextProvider.GetClientContext(context.SiteUrl)
                Try
                    ' This only queues a request; the server is not contacted until ExecuteQuery,
                    ' which is where a missing file or a denied request surfaces.
                    Dim _f = ctx.Web.GetFileByServerRelativeUrl(uri)
                    Try
                        ctx.Load(_f)

                        ctx.ExecuteQuery()
                    Catch wex As WebException
                        ' Only a 403 in federated mode reloads the sign-in and repeats the query
                        ' once. A web error other than a 403, and a failed repeat, go to the outer
                        ' handler, which logs them and returns False.
                        If wex.Response IsNot Nothing AndAlso CType(wex.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden Then
                            ' A 403 outside federated mode is caught here without a repeat, so
                            ' execution goes on to open the file.
                            If (_contextProvider.Mode = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Federated) Then
                                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ContentSynchronizerSource(), ResourceStrings.LogMessages.DownloadFileFailed(), ResourceStrings.LogMessages.RetryingWithRefreshedCredentials(), DateTime.Now)
                                _contextProvider.ReloadFederatedContext()
                                ctx.Load(_f)
                                ctx.ExecuteQuery()
                            End If

                        Else
                            Throw
                        End If
                    End Try
                    ' OpenBinaryDirect fetches the raw bytes in its own request using the
                    ' context's credentials, separately from the batched query above.
                    Dim _all As FileInformation = File.OpenBinaryDirect(_f.Context, uri)
                    _fileStream = _all.Stream
                    ' With no writer, the file is still opened and the method still returns True
                    ' without copying anything.
                    If stream IsNot Nothing Then
                        ' A Visual Basic array bound is the upper index, so this buffer holds 4097
                        ' bytes. A 10000-byte file is read as 4097, 4097 and 1806 bytes, and then
                        ' 0 ends the loop.
                        Dim buffer As Byte() = New Byte(4096) {}
                        Dim bytesRead As Integer
                        ''read until Read method returns 0 (end of the stream has been reached)
                        bytesRead = _fileStream.Read(buffer, 0, buffer.Length)
                        Do While bytesRead > 0
                            stream.Write(buffer, 0, bytesRead)
                            ' Flushing after every chunk passes the data on to the writer's
                            ' underlying stream as it arrives rather than only at the end.
                            stream.Flush()
                            Array.Clear(buffer, 0, buffer.Length)
                            bytesRead = _fileStream.Read(buffer, 0, buffer.Length)
                        Loop
                    End If
                    Return True
                Catch ex As Exception
                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ContentSynchronizerSource(), ResourceStrings.LogMessages.DownloadFileFailed(), ex.Message, uri)

                    Return False
                Finally
                    ' This also runs after Return True and disposes the server stream. The
                    ' caller's writer is left open.
                    If _fileStream IsNot Nothing Then _fileStream.Dispose()
                End Try
            End Using
        End Function

        Friend Function OpenFileStream(ByVal context As SiteManagement.SharePointWeb, ByVal uri As String, ByVal size As Long) As IO.Stream
            Dim _fileStream As IO.Stream = Nothing
            Using ctx As ClientContext = context.Connection.GetClientContext(context.SiteUrl)
                Try
                    Dim _all As FileInformation = File.OpenBinaryDirect(ctx, uri)
                    ctx.ExecuteQuery()
                    _fileStream = _all.Stream
                    Dim _memoryStream As New IO.MemoryStream
                    ' The whole file is buffered in memory so that the returned stream stays
                    ' readable after the Finally block and the Using block dispose the server
                    ' stream and the context.
                    _fileStream.CopyTo(_memoryStream)
                    ' The stream is rewound so the caller reads from the first byte.
                    _memoryStream.Position = 0
                    Return _memoryStream
                Catch ex As Exception
                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ContentSynchronizerSource(), ResourceStrings.LogMessages.DownloadFileFailed(), ex.Message, uri)

                Finally
                    If _fileStream IsNot Nothing Then _fileStream.Dispose()
                End Try
            End Using
            ' This is reached only after a failure has been logged.
            Return Nothing
        End Function

        Friend Function GetFileInfo(ByVal context As SiteManagement.SharePointWeb, ByVal uri As String) As FileInformation
            Dim filestream As IO.Stream = Nothing
            Dim AS_str As IO.MemoryStream = Nothing
            Using ctx As ClientContext = context.Connection.GetClientContext(context.SiteUrl)


                Try

                    Dim _f = ctx.Web.GetFileByServerRelativeUrl(uri)
                    ' Loading the file item first makes a missing or inaccessible file fail here,
                    ' before the binary open.
                    ctx.Load(_f)

                    ctx.ExecuteQuery()
                    Dim _all As FileInformation = File.OpenBinaryDirect(ctx, uri)
                    ctx.ExecuteQuery()

                    ' The returned FileInformation carries a stream that this method never
                    ' disposes, so the caller owns it.
                    Return _all

                Catch ex As Exception
                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ContentSynchronizerSource(), ResourceStrings.LogMessages.GetFileInfoFailed(), ex.Message, uri)

                End Try
            End Using
            Return Nothing
        End Function


        ''' <summary>
        ''' The listitem, ContentType and both ByRef arguments are neither read nor assigned here,
        ''' so callers get their ByRef values back unchanged.
        ''' </summary>
        Friend Function UploadFile(ByVal configuration As SiteManagement.SharePointWeb, ByVal url As String, ByVal content As IO.Stream, ByVal filedirectory As String, ByVal listitem As SiteManagement.ListDefinition, ByRef filehashvalue As String, ByRef resultingDocumentEntryUniqueId As String, Optional ByVal ContentType As String = "") As Boolean

            Try
                Using ctx As ClientContext = configuration.Connection.GetClientContext(configuration.SiteUrl)
                    ' A directory without a leading separator gets one, so directory D and name N
                    ' join as separator, D, separator, N, which is a server-relative path.
                    If filedirectory.StartsWith(ResourceStrings.LogMessages.UrlSeparator()) = False Then filedirectory = String.Concat(ResourceStrings.LogMessages.UrlSeparator(), filedirectory)
                    Dim completeRelativeUrl As String = String.Concat(filedirectory, ResourceStrings.LogMessages.UrlSeparator(), url)
                    ' The True argument overwrites any existing file at that path.
                    File.SaveBinaryDirect(ctx, completeRelativeUrl, content, True)
                    Return True
                End Using

            Catch ex As Exception
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ContentSynchronizerSource(), ResourceStrings.LogMessages.UploadFileFailed(), ex.Message)
            End Try
            ' This is reached only when an exception was logged; nothing is rethrown.
            Return False
        End Function
    End Class
End Namespace
