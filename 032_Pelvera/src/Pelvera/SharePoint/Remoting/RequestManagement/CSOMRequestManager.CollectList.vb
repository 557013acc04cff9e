' Enumerates the lists of the site at request.Url through the SharePoint client object model and
' delivers them in one of three shapes, chosen by extend and fileName. The shapes are an indented
' UTF-8 XML file of list attributes, one ListRequestResultEx per list built from its SchemaXml, or
' one ListRequestResult per list carrying its root folder URL. Every path queues a LoadQuery and
' runs ExecuteQuery; on a 403 under the federated provider it calls RefreshContext on
' m_HttpRequestManager and repeats the query once. Each loop checks CancelRequested before every
' list. Per-list failures are logged and skipped, while failures of the list query itself reach
' the outer handler.
Imports System.Net
Imports System.Security
Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports System.Text

Imports Pelvera.Windows.Application.Logging
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Security.Cryptography.X509Certificates
Imports System.IO.Compression

Imports Microsoft.IdentityModel.Tokens.Saml2
Imports Microsoft.IdentityModel.Tokens

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class CSOMRequestManager

#Region " Phase 1: Process and Methods "
#Region " Lists "

        'get list using CSOM
        Friend Sub CollectList(ByVal request As IListCollectRequest, ByVal extend As Boolean, Optional ByVal fileName As String = "")

            ' Any exception that escapes the branches below, including a rethrown non-403
            ' WebException or a failed retry, ends up in the outer Catch, which logs it and
            ' rethrows.
            Try


                ' The same context serves the list query and every later root folder load, and it
                ' is disposed once all lists have been handed on.
                Using clientContext As ClientContext = m_HttpRequestManager.CreateClientContext(request.Url)

                    ' Only a reference to the web's list collection; nothing is fetched from the
                    ' server until a LoadQuery on it is followed by ExecuteQuery.
                    Dim lists As ListCollection = clientContext.Web.Lists

                    ' Receives the LoadQuery result, whose items are only filled in once
                    ' ExecuteQuery has completed.
                    Dim listCol As IEnumerable

                    ' extend selects one of the two cached shapes (XML file or SchemaXml); without
                    ' it, each list is reported together with its root folder.
                    If extend Then
                        ' A non-empty fileName sends the output to an XML file instead of to
                        ' request.OnCollect.
                        If (Not String.IsNullOrEmpty(fileName)) Then
                            Dim writer As XmlTextWriter = Nothing
                            ' Opening the writer creates or overwrites the file before any query
                            ' has run.
                            writer = New XmlTextWriter(fileName, System.Text.Encoding.UTF8)

                            writer.Formatting = System.Xml.Formatting.Indented

                            Try
                                ' Include limits the fetched properties to these four, so the loop
                                ' below may read only these members of each List.
                                listCol = clientContext.LoadQuery(Of List)(lists.Include(Function(item) item.DefaultViewUrl,
                                                                                        Function(item) item.Title,
                                                                                        Function(item) item.Id,
                                                                                        Function(item) item.ParentWebUrl))

                                ' The single round trip that fills listCol; a WebException from it
                                ' goes to the handler below.
                                clientContext.ExecuteQuery()
                            Catch webEx As WebException

                                ' Only a 403 under the federated provider is retried, once, after
                                ' ex.RefreshContext. Other web errors are rethrown.
                                If webEx.Response IsNot Nothing AndAlso CType(webEx.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden AndAlso m_HttpRequestManager.Provider = StsProvider.Federated Then

                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectList - extend (local caching)", "Retry", DateTime.Now)
                                    ' The query is repeated after the refresh; if the second
                                    ' ExecuteQuery fails, its exception leaves this handler and
                                    ' reaches the outer Catch.
                                    m_HttpRequestManager.RefreshContext()

                                    listCol = clientContext.LoadQuery(Of List)(lists.Include(Function(item) item.DefaultViewUrl,
                                                                                        Function(item) item.Title,
                                                                                        Function(item) item.Id,
                                                                                        Function(item) item.ParentWebUrl))

                                    clientContext.ExecuteQuery()

                                Else
                                    Throw
                                End If

                            End Try

                            ' The in-memory document accumulates one list element per list under a
                            ' single lists root.
                            Dim xd1 As XmlDocument = New XmlDocument()
                            Dim nodeA As XmlNode

                            nodeA = xd1.CreateElement("lists")
                            xd1.AppendChild(nodeA)

                            ' Each pass adds one element to the document and writes to the file; a
                            ' cancel request stops the loop, but the writer is still flushed and
                            ' closed afterwards.
                            For Each list As List In listCol
                                Dim nodeTemp1 As XmlElement = Nothing
                                Dim docElement As XmlNode = Nothing

                                Dim xa_ID As XmlAttribute = Nothing, xa_Title As XmlAttribute = Nothing, xa_defaultViewUrl As XmlAttribute = Nothing, xa_weburl As XmlAttribute = Nothing
                                Try

                                    ' Cancellation is polled once per list, so a list already in
                                    ' progress finishes before the loop stops.
                                    If m_HttpRequestManager.CancelRequested Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectList", "User canceled the list enumeration process")
                                        Exit For
                                    End If

                                    nodeTemp1 = xd1.CreateElement("list")
                                    nodeA.AppendChild(nodeTemp1)

                                    xa_ID = xd1.CreateAttribute("ID")
                                    xa_Title = xd1.CreateAttribute("Title")
                                    xa_weburl = xd1.CreateAttribute("WebFullUrl")

                                    xa_defaultViewUrl = xd1.CreateAttribute("DefaultViewUrl")

                                    ' The Guid is written in its default hyphenated form.
                                    xa_ID.Value = list.Id.ToString()
                                    xa_Title.Value = list.Title

                                    ' The attribute keeps its empty value unless the URL ends in
                                    ' .aspx; for example, "/Lists/Tasks/AllItems.aspx" is kept,
                                    ' while "/Lists/Tasks" or Nothing leaves DefaultViewUrl empty.
                                    If String.IsNullOrEmpty(list.DefaultViewUrl) OrElse Not list.DefaultViewUrl.EndsWith(".aspx") Then
                                    Else
                                        xa_defaultViewUrl.Value = list.DefaultViewUrl
                                    End If

                                    xa_weburl.Value = list.ParentWebUrl
                                    nodeTemp1.Attributes.Append(xa_ID)
                                    nodeTemp1.Attributes.Append(xa_Title)
                                    ' The attribute is appended even when it has no value, so
                                    ' every list element carries all four attributes.
                                    nodeTemp1.Attributes.Append(xa_defaultViewUrl)
                                    nodeTemp1.Attributes.Append(xa_weburl)

                                    docElement = xd1.DocumentElement
                                    ' WriteContentTo writes the child nodes of the lists root, not
                                    ' the root element itself, into the open writer.
                                    docElement.WriteContentTo(writer)
                                Catch ex As Exception
                                    ' A failure on one list is logged with its title, and the loop
                                    ' moves on to the next list.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectList", "inner loop", list.Title, ex.Message)
                                End Try
                            Next

                            ' Closing flushes the indented XML and releases the file handle.
                            If (writer IsNot Nothing) Then
                                writer.Flush()
                                writer.Close()

                            End If

                        Else

                            Try
                                ' Only SchemaXml is fetched here, because each result is built
                                ' solely from that schema document.
                                listCol = clientContext.LoadQuery(Of List)(lists.Include(Function(item) item.SchemaXml))

                                clientContext.ExecuteQuery()
                            Catch webEx As WebException


                                If webEx.Response IsNot Nothing AndAlso CType(webEx.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden AndAlso m_HttpRequestManager.Provider = StsProvider.Federated Then

                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectList - extend", "Retry", DateTime.Now)
                                    ' Same single retry as the file branch, with the same
                                    ' SchemaXml-only query.
                                    m_HttpRequestManager.RefreshContext()


                                    listCol = clientContext.LoadQuery(Of List)(lists.Include(Function(item) item.SchemaXml))

                                    clientContext.ExecuteQuery()

                                Else
                                    Throw
                                End If

                            End Try

                            ' Each list's schema becomes its own XmlDocument, and its root element
                            ' is passed on to the request.
                            For Each item As List In listCol
                                'collect using SchemaXml
                                Try
                                    If m_HttpRequestManager.CancelRequested Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectList", "User canceled the list enumeration process")
                                        Exit For
                                    End If

                                    Dim doc = New XmlDocument()
                                    ' LoadXml throws on malformed schema text; the Catch below
                                    ' logs it and skips that list.
                                    doc.LoadXml(item.SchemaXml)
                                    Dim node = doc.DocumentElement

                                    ' The result is handed straight to the caller's OnCollect, so
                                    ' the caller sees lists one at a time, in the order the server
                                    ' returned them.
                                    request.OnCollect(New ListRequestResultEx(node))
                                Catch ex As Exception

                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequstManger", "CollectList", "inner loop", ex.Message)

                                End Try

                            Next


                        End If

                    Else

                        Dim col As IEnumerable

                        Try
                            ' RootFolder is in the Include here alongside the properties used to
                            ' build the result.
                            col = clientContext.LoadQuery(Of List)(lists.Include(Function(item) item.SchemaXml,
                                                                                      Function(item) item.BaseType,
                                                                                       Function(item) item.BaseTemplate,
                                                                                       Function(item) item.Title,
                                                                                     Function(item) item.Id,
                                                                                       Function(item) item.RootFolder,
                                                                                     Function(item) item.ParentWebUrl))

                            clientContext.ExecuteQuery()
                        Catch webEx As WebException


                            If webEx.Response IsNot Nothing AndAlso CType(webEx.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden AndAlso m_HttpRequestManager.Provider = StsProvider.Federated Then

                                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectList - not extend", "Retry", DateTime.Now)
                                m_HttpRequestManager.RefreshContext()
                                ' The retry re-issues the list query with its own Include list
                                ' before running it again.
                                col = clientContext.LoadQuery(Of List)(lists.Include(Function(item) item.SchemaXml,
                                                                                    Function(item) item.BaseType,
                                                                                   Function(item) item.BaseTemplate,
                                                                                     Function(item) item.Title,
                                                                                   Function(item) item.Id,
                                                                                     Function(item) item.ParentWebUrl))
                                clientContext.ExecuteQuery()
                            Else
                                Throw
                            End If

                        End Try

                        ' For every list that passes the filter, a separate ExecuteQuery loads its
                        ' root folder, so the number of round trips grows with the number of
                        ' lists.
                        For Each item As List In col
                            ' These values are set before the inner Try so that the WebException
                            ' handler below can reuse them without reading the list again.
                            Dim isLibrary As Boolean
                            Dim baseTemplate As Integer
                            Dim listBaseType As Integer
                            Try
                                If m_HttpRequestManager.CancelRequested Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectList", "User canceled the list enumeration process")
                                    Exit For
                                End If

                                'new implementation
                                isLibrary = item.BaseType = BaseType.DocumentLibrary
                                ' BaseTemplate and BaseType are stored as plain integers in the
                                ' result.
                                baseTemplate = item.BaseTemplate
                                listBaseType = item.BaseType
                                Try
                                    ' When only libraries are wanted, lists whose BaseType is not
                                    ' DocumentLibrary are skipped without any server call.
                                    If request.CollectLibrariesOnly Then
                                        If (isLibrary) Then
                                            ' Loading RootFolder is what makes ServerRelativeUrl
                                            ' readable on the next line.
                                            clientContext.Load(item.RootFolder)
                                            clientContext.ExecuteQuery()

                                            ' The third argument is always String.Empty in this
                                            ' path; the URL passed on is the root folder's
                                            ' server-relative URL.
                                            request.OnCollect(New ListRequestResult(item.Title, item.Id.ToString(), String.Empty, item.RootFolder.ServerRelativeUrl, item.ParentWebUrl, isLibrary, baseTemplate, listBaseType))
                                        End If
                                    Else
                                        clientContext.Load(item.RootFolder)

                                        clientContext.ExecuteQuery()
                                        request.OnCollect(New ListRequestResult(item.Title, item.Id.ToString(), String.Empty, item.RootFolder.ServerRelativeUrl, item.ParentWebUrl, isLibrary, baseTemplate, listBaseType))
                                    End If

                                Catch webEx As WebException

                                    ' The root folder load is retried once on a federated 403,
                                    ' repeating the same library filter. Other web errors are rethrown.
                                    If webEx.Response IsNot Nothing AndAlso CType(webEx.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden AndAlso m_HttpRequestManager.Provider = StsProvider.Federated Then

                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectList - not extend (load root folder)", "Retry", DateTime.Now)
                                        ' After the refresh, the same library filter and root
                                        ' folder load are repeated once for this list only.
                                        m_HttpRequestManager.RefreshContext()
                                        If request.CollectLibrariesOnly Then
                                            If (isLibrary) Then
                                                clientContext.Load(item.RootFolder)
                                                clientContext.ExecuteQuery()

                                                request.OnCollect(New ListRequestResult(item.Title, item.Id.ToString(), String.Empty, item.RootFolder.ServerRelativeUrl, item.ParentWebUrl, isLibrary, baseTemplate, listBaseType))
                                            End If
                                        Else
                                            clientContext.Load(item.RootFolder)

                                            clientContext.ExecuteQuery()
                                            request.OnCollect(New ListRequestResult(item.Title, item.Id.ToString(), String.Empty, item.RootFolder.ServerRelativeUrl, item.ParentWebUrl, isLibrary, baseTemplate, listBaseType))
                                        End If


                                    Else
                                        ' A non-403 WebException, or one outside the federated
                                        ' provider, rises to the Catch below, so it is logged for
                                        ' this list and the loop continues.
                                        Throw
                                    End If

                                End Try

                                'end new implementation

                            Catch ex As Exception

                                ' Per-list errors, including a failed root folder retry, are
                                ' logged with the list title and do not stop enumeration.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectList", "inner loop", item.Title, ex.Message)


                            End Try

                        Next

                    End If

                End Using

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectList", ex.Message)
                ' Callers receive a plain System.Exception that carries only the message, so the
                ' original exception type does not propagate past this method.
                Throw New System.Exception(ex.Message)
            End Try

        End Sub


#End Region



#End Region




    End Class

End Namespace
