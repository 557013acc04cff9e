' Gathers SharePoint inventory data through the client object model: it lists sub-sites and
' list-item attachments, passes each hit to the request's OnCollect callback, and reads list
' permissions, form names and a web property. Contexts come from _httpRequestManager or from the
' owning web's RequestManager. The three Create…Context functions build contexts for cookie, forms
' and online credential schemes, and each one wires an ExecutingWebRequest handler that adds the
' shared cookie container and an auth header. The collection methods log their failures instead of
' throwing. On a 403 under a federated provider they refresh the context once and repeat the same
' load. The permission and form queries let exceptions reach the caller.
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.Services.Protocols
Imports System.Net
Imports System.ServiceModel
Imports System.IO
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.RequestManagement.Utilities

Imports Microsoft.SharePoint.Client

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class CSOMRequestManager

        ''' <summary>
        ''' Raised to True by CancelCollect; nothing in this file resets it.
        ''' </summary>
        Private _cancelcollect As Boolean

        ''' <summary>
        ''' Supplies contexts, the provider kind, credentials and the cookie container that the
        ''' context builders and request handlers below read.
        ''' </summary>
        Private _httpRequestManager As HttpRequestManager

        ''' <summary>
        ''' Reports each sub-site of rqst.Url that the current user can see, one
        ''' InventoryRequestResult per site, through rqst.OnCollect. A load failure is logged and
        ''' ends the call without any results.
        ''' </summary>
        Friend Sub CollectSubWeb(ByVal rqst As ICollectInventoryRequest, ByVal parentweb As SPWeb)
            Using Context As ClientContext = _httpRequestManager.CreateClientContext(rqst.Url)

                Dim web As Web = Context.Web
                Dim subwebs As WebCollection = web.GetSubwebsForCurrentUser(New SubwebQuery)
                Dim coll As IEnumerable

                Try
                    ' Version families above 2 load the absolute Url. Older ones load only
                    ' ServerRelativeUrl, and the loop later turns that into an absolute URL.
                    If parentweb.RequestManager.VersionFamily > 2 Then
                        coll = Context.LoadQuery(subwebs.Include(Function(item) item.Title, Function(item) item.Url, Function(item) item.Id))
                    Else
                        coll = Context.LoadQuery(subwebs.Include(Function(item) item.Title, Function(item) item.ServerRelativeUrl, Function(item) item.Id))
                    End If
                    Context.ExecuteQuery()
                Catch webEx As WebException
                    ' Only a 403 under the federated provider gets a single retry after
                    ' RefreshContext. Any other WebException is logged and the method returns. If
                    ' the retry throws, the exception leaves this method, because no outer catch
                    ' surrounds this block.
                    If webEx.Response IsNot Nothing AndAlso CType(webEx.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden AndAlso _httpRequestManager.Provider = StsProvider.Federated Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectSubWeb", "Retry", DateTime.Now)
                        _httpRequestManager.RefreshContext()
                        If parentweb.RequestManager.VersionFamily > 2 Then
                            coll = Context.LoadQuery(subwebs.Include(Function(item) item.Title, Function(item) item.Url, Function(item) item.Id))
                        Else
                            coll = Context.LoadQuery(subwebs.Include(Function(item) item.Title, Function(item) item.ServerRelativeUrl, Function(item) item.Id))
                        End If
                        Context.ExecuteQuery()
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectSubWeb", webEx.Message)
                        Return
                    End If
                End Try


                Dim result As InventoryRequestResult
                Try
                    For Each subWeb As Web In coll
                        ' The per-site try logs a bad entry and lets the loop go on to the next
                        ' sub-site.
                        Try
                            If parentweb.RequestManager.VersionFamily > 2 Then
                                result = New InventoryRequestResult(0, subWeb.Title, subWeb.Url, rqst.Url, 0)
                                result.ID = subWeb.Id.ToString()
                                rqst.OnCollect(result)
                            Else
                                Dim url As String = rqst.Url
                                url = HttpUtility.UrlDecode(rqst.Url)
                                Dim uri As New Uri(url)
                                Dim baseAddress As String = uri.GetLeftPart(UriPartial.Authority)
                                result = New InventoryRequestResult(0, subWeb.Title, String.Format("{0}{1}", baseAddress, subWeb.ServerRelativeUrl), rqst.Url, 0)
                                result.ID = subWeb.Id.ToString()
                                rqst.OnCollect(result)
                            End If

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectSubWeb", "inner loop", ex.Message)
                        End Try
                    Next subWeb
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectSubWeb", ex.Message)
                End Try

            End Using

        End Sub

        ''' <summary>
        ''' Emits the absolute URL of every attachment on one list item. Errors inside the context
        ''' are logged by the inner catch, and failures while creating the context are logged by the
        ''' outer one, so callers never see an exception.
        ''' </summary>
        Friend Sub CollectListItemAttachments(ByVal rqst As IAttachmentCollectRequest)
            Try
                Dim parentAbsoluteUrl As String = String.Empty

                Using context As ClientContext = _httpRequestManager.CreateClientContext(rqst.Url)
                    Try
                        ' GetById and GetItemById only queue requests. ExecuteQuery is what fails
                        ' if the list or the item does not exist, and that failure lands in the
                        ' inner catch.
                        Dim lstSource As List = context.Web.Lists.GetById(rqst.ListGuid)
                        Dim itmSource As ListItem = lstSource.GetItemById(rqst.ListItemID)
                        Try
                            context.Load(lstSource)
                            context.Load(itmSource)
                            context.ExecuteQuery()
                        Catch webEx As WebException
                            If webEx.Response IsNot Nothing AndAlso CType(webEx.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden AndAlso _httpRequestManager.Provider = StsProvider.Federated Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectListitemAttachments - item load", "Retry", DateTime.Now)
                                _httpRequestManager.RefreshContext()
                                context.Load(lstSource)
                                context.Load(itmSource)
                                context.ExecuteQuery()
                            Else
                                Throw
                            End If
                        End Try

                        Dim url As String = HttpUtility.UrlDecode(rqst.Url)
                        Dim uri As New Uri(url)
                        parentAbsoluteUrl = uri.GetLeftPart(UriPartial.Authority)
                        Dim listRelativeUrl As String = rqst.ParentList.AbsoluteUrl.Replace(parentAbsoluteUrl, String.Empty)
                        Dim fld As Microsoft.SharePoint.Client.Folder = context.Web.GetFolderByServerRelativeUrl(String.Concat(listRelativeUrl, "/Attachments/", rqst.ListItemID))

                        Try
                            context.Load(fld)
                            context.Load(fld.Files)
                            context.ExecuteQuery()
                        Catch webEx As WebException
                            If webEx.Response IsNot Nothing AndAlso CType(webEx.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden AndAlso _httpRequestManager.Provider = StsProvider.Federated Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectListitemAttachments - Attachments load", "Retry", DateTime.Now)
                                _httpRequestManager.RefreshContext()
                                context.Load(fld)
                                context.Load(fld.Files)
                                context.ExecuteQuery()
                            Else
                                Throw
                            End If
                        End Try

                        For Each att As Microsoft.SharePoint.Client.File In fld.Files
                            ' Adds the authority back in front of each file's server-relative URL
                            ' to make the absolute attachment address.
                            rqst.OnCollect(New AttachmentRequestResult(parentAbsoluteUrl & att.ServerRelativeUrl))
                        Next
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectListItemAttachmetns", ex.Message)
                    End Try
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectListItemAttachments", "Creating context", ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Only sets the flag; it makes no request and sends nothing to the server.
        ''' </summary>
        Friend Sub CancelCollect()
            Try
                _cancelcollect = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CancelCollect", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Maps an approval status name to its numeric code. "Rejected" and "Denied" both map to 1,
        ''' and any unknown name falls back to 2, the same code as "Pending".
        ''' </summary>
        Private Function GetApprovalStatus(ByVal statusFilter As String) As Integer
            Select Case statusFilter
                Case "Approved"
                    Return 0
                Case "Rejected"
                    Return 1
                Case "Denied"
                    Return 1
                Case "Pending"
                    Return 2
                Case "Draft"
                    Return 3
                Case "Scheduled"
                    Return 4
                Case Else
                    Return 2
            End Select
        End Function

        ''' <summary>
        ''' Returns the whole stream as a byte array and disposes the stream, which the caller
        ''' therefore loses. The stream must support Length and Seek, because the buffer size comes
        ''' from Length and reading restarts at position 0.
        ''' </summary>
        Friend Shared Function ReadFully(ByVal input As Stream) As Byte()
            Using input
                Dim index As Integer = 0
                Dim buffer As Byte() = New Byte(CInt(input.Length) - 1) {}
                Dim data As Byte() = New Byte(1023) {}

                input.Seek(0, SeekOrigin.Begin)
                Dim read As Integer = input.Read(data, 0, 1024)

                ' Copies data in blocks of up to 1024 bytes. A 2500-byte stream is read as 1024,
                ' 1024 and 452 bytes, and the next read returns 0, which ends the loop.
                While (read > 0)
                    System.Buffer.BlockCopy(data, 0, buffer, index, read)
                    index += read
                    read = input.Read(data, 0, 1024)
                End While

                Return buffer
            End Using
        End Function

        ''' <summary>
        ''' Reads the BING_MAPS_KEY entry from the property bag of the list's parent web, using that
        ''' web's own RequestManager. Any failure is logged and the result is an empty string.
        ''' </summary>
        Friend Function GetBingMapKey(ByVal spList As SPList) As String
            Dim key As String = String.Empty
            Try
                Using context As ClientContext = spList.ParentWeb.RequestManager.CreateClientContext(spList.ParentWeb.Url)
                    Dim web As Web = context.Web
                    context.Load(web.AllProperties)
                    context.ExecuteQuery()
                    key = CType(web.AllProperties("BING_MAPS_KEY"), String)
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RestRequestManager", "GetKey", ex.Message)
            End Try
            Return key
        End Function

        ''' <summary>
        ''' Loads only EffectiveBasePermissions, using the expression overload of Load. No catch is
        ''' present, so server errors and a missing list reach the caller.
        ''' </summary>
        Friend Function GetEffectiveListPermission(ByVal spWeb As SPWeb, ByVal spListGuid As Guid) As BasePermissions
            Using context As ClientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                Dim spList As List = context.Web.Lists.GetById(spListGuid)
                context.Load(spList, Function(list) list.EffectiveBasePermissions)
                context.ExecuteQuery()
                Return spList.EffectiveBasePermissions
            End Using
        End Function

        ''' <summary>
        ''' Loads only HasUniqueRoleAssignments for the list. As with the permission query,
        ''' exceptions pass straight to the caller.
        ''' </summary>
        Friend Function HasUniqueListPermission(ByVal spWeb As SPWeb, ByVal spListGuid As Guid) As Boolean
            Using context As ClientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                Dim spList As List = context.Web.Lists.GetById(spListGuid)
                context.Load(spList, Function(list) list.HasUniqueRoleAssignments)
                context.ExecuteQuery()
                Return spList.HasUniqueRoleAssignments
            End Using
        End Function

        ''' <summary>
        ''' Returns the file names of the list's forms, leaving out new-item forms.
        ''' </summary>
        Friend Function GetCustomFormNames(ByVal spWeb As SPWeb, ByVal spListGuid As Guid, ByVal webUrl As String) As List(Of String)
            Using context As ClientContext = _
                spWeb.RequestManager.CreateClientContext(spWeb.Url)

                Dim spList As List = context.Web.Lists.GetById(spListGuid)
                Dim formNames As New List(Of String)()

                Dim forms As FormCollection = spList.Forms
                context.Load(spList)
                context.Load(forms)
                context.ExecuteQuery()

                For Each form As Microsoft.SharePoint.Client.Form In forms
                    If form.FormType <> PageType.NewForm Then
                        Dim formName As String
                        ' Removes webUrl and then keeps the text after the last "/". For example,
                        ' "/sites/a/Lists/T/EditForm.aspx" gives "EditForm.aspx". If the URL has
                        ' no "/", LastIndexOf returns -1 and the whole string is kept.
                        formName = form.ServerRelativeUrl.Replace(webUrl, String.Empty)
                        formName = formName.Substring(formName.LastIndexOf("/") + 1)
                        formNames.Add(formName)
                    End If
                Next

                Return formNames
            End Using

        End Function

#Region "Credential Evaluation"
        ''' <summary>
        ''' Returns a bare context when no cookie container exists. Otherwise it attaches
        ''' OnExecutingWebRequest so that every request carries the shared cookies.
        ''' </summary>
        Friend Function CreateSimpleContext(ByVal url As String) As ClientContext
            Dim context = New ClientContext(url)

            'If no credential is required then return the context
            'else Evaluate Credentials
            If _httpRequestManager.CookieContainer Is Nothing Then
                Return context
            End If

            Try
                AddHandler context.ExecutingWebRequest, AddressOf OnExecutingWebRequest
            Catch
            End Try

            Return context
        End Function

        ''' <summary>
        ''' Returns a bare context when no credentials are set. Otherwise it switches the context to
        ''' forms authentication and logs in with the stored user name and password.
        ''' </summary>
        Friend Function CreateFormsContext(ByVal _
            url As String) As ClientContext

            Dim context = New ClientContext(url)

            'If no credential is required then return the context
            'else Evaluate Credentials
            If _httpRequestManager.Credentials Is Nothing Then
                Return context
            End If

            Dim oCred As NetworkCredential = _httpRequestManager.Credentials

            context.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication

            context.FormsAuthenticationLoginInfo = _
            New FormsAuthenticationLoginInfo(oCred.UserName, _
            oCred.Password)

            Try
                AddHandler context.ExecutingWebRequest, AddressOf OnExecutingWebRequestForms
            Catch
            End Try

            Return context

        End Function

        ''' <summary>
        ''' With stored credentials, builds online credentials from the user name and
        ''' SecurePassword; without them, it uses the process's default credentials. In both cases
        ''' it attaches the online request handler.
        ''' </summary>
        Friend Function CreateOnlineForms365Context(ByVal url As String) As ClientContext
            Dim context = New ClientContext(url)

            'If no credential is required then return the context
            'else Evaluate Credentials
            If _httpRequestManager.Credentials IsNot Nothing Then
                Dim credential As NetworkCredential = _httpRequestManager.Credentials
                Dim o365Credentials = New SharePointOnlineCredentials(credential.UserName, credential.SecurePassword)
                context.Credentials = o365Credentials
            Else
                context.Credentials = CredentialCache.DefaultCredentials
            End If

            Try
                AddHandler context.ExecutingWebRequest, AddressOf OnExecutingWebRequestOnlineForms
            Catch
            End Try

            Return context
        End Function

        Private Sub OnExecutingWebRequest _
                    (ByVal sender As Object, ByVal e As WebRequestEventArgs)

            ' This new container is replaced right away by the shared container on the next
            ' statement.
            e.WebRequestExecutor.WebRequest.CookieContainer = New CookieContainer()

            e.WebRequestExecutor.WebRequest.CookieContainer = _
            _httpRequestManager.CookieContainer


            ' Sends the forms-auth header with "t" and a fixed browser user-agent string with
            ' every request.
            e.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t")
            e.WebRequestExecutor.WebRequest.UserAgent = "Mozilla/5.0 (Windows NT 6.3; Trident/7.0; rv:11.0) like Gecko"
        End Sub

        Private Sub OnExecutingWebRequestForms _
        (ByVal sender As Object, ByVal e As WebRequestEventArgs)

            e.WebRequestExecutor.WebRequest.CookieContainer = _
            New CookieContainer()

            ' Keeps the fresh empty container when the manager has no cookies, so the request
            ' still has a container to receive cookies.
            If _httpRequestManager.CookieContainer Is Nothing = False Then
                e.WebRequestExecutor.WebRequest.CookieContainer = _
                _httpRequestManager.CookieContainer

            End If

            e.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t")
            e.WebRequestExecutor.WebRequest.UserAgent = "Mozilla/5.0 (Windows NT 6.3; Trident/7.0; rv:11.0) like Gecko"
        End Sub

        Private Sub OnExecutingWebRequestOnlineForms _
       (ByVal sender As Object, ByVal e As WebRequestEventArgs)
            ' Reuses the shared cookies only when they exist. This handler sends the header with
            ' "f" and leaves the user agent unchanged.
            If _httpRequestManager.CookieContainer Is Nothing = False Then
                e.WebRequestExecutor.WebRequest.CookieContainer = _httpRequestManager.CookieContainer
            End If
            e.WebRequestExecutor.WebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f")
        End Sub
#End Region

    End Class
End Namespace
