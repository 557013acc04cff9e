' Reads SharePoint file version history and list inventory through the client object model and
' hands each result to the request's OnCollect callback. Both methods get a ClientContext from the
' shared _versionsManager field, run their queries on it, and dispose it in a Finally block
' whether or not the queries succeed. CollectFileVersions loads the version collection, then each
' version's properties one round trip at a time. CollectList loads every list's schema XML in one
' query and reads its attributes from that XML. If a federated provider answers 403, CollectList
' refreshes and retries once. Version collection only logs its errors, while CollectList logs and
' rethrows outer failures.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Xml

Imports System.Web
Imports System.ServiceModel
Imports System.Diagnostics
Imports Pelvera.SharePoint.Remoting.Request
Imports System.Net
Imports Microsoft.IdentityModel.Protocols.WSTrust
Imports Microsoft.IdentityModel.Protocols.WSTrust.Bindings
Imports System.ServiceModel.Security
Imports System.ServiceModel.Description
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports Pelvera.SharePoint.Remoting.Credentials
Imports Pelvera.SharePoint.Remoting.Cmdlets
Imports Pelvera.SharePoint.Remoting.Entity
Imports System.Net.Security
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application.Logging


Namespace Pelvera.SharePoint.Remoting.RequestManagement
Partial Public Class CSOMRequestManager
    ''' <summary>
    ''' Shared by both methods and dereferenced without a null check, so it must be assigned before
    ''' either is called; otherwise the outer Catch gets the failure.
    ''' </summary>
    Dim _versionsManager As HttpRequestManager
    ''' <summary>
    ''' Failures are logged and swallowed, so the caller receives only the results delivered before
    ''' the error, with no exception.
    ''' </summary>
    Friend Sub CollectFileVersions(request As IVersionCollectRequest)
        Dim url As String = String.Empty

        Dim ctx As ClientContext
        Dim file As File
        Dim version As FileVersion
        Try
            ' If context creation throws, ctx is never assigned and only the outer Catch runs.
            ctx = _versionsManager.CreateClientContext(request.Url)
            Try
                Try
                    file = ctx.Web.GetFileByServerRelativeUrl(request.FileUrl)
                    ctx.Load(file.Versions)
                    ctx.ExecuteQuery()

                    For Each version In file.Versions
                        ' Size is requested only for families newer than SharePoint2010; older
                        ' families load the same properties without it.
                        If _versionsManager.VersionFamily > SPVersionFamily.SharePoint2010 Then
                            ctx.Load(version, Function(w) w.Created, Function(w) w.CreatedBy, Function(w) w.Size, Function(w) w.Url, Function(w) w.IsCurrentVersion, Function(w) w.CheckInComment)
                        Else
                            ctx.Load(version, Function(w) w.Created, Function(w) w.CreatedBy, Function(w) w.Url, Function(w) w.IsCurrentVersion, Function(w) w.CheckInComment)
                        End If

                        ' One query per version, so a file with N versions costs N+1 server round
                        ' trips.
                        ctx.ExecuteQuery()

                        ' The current version is skipped, so only historical versions reach
                        ' OnCollect.
                        If Not version.IsCurrentVersion Then
                            request.OnCollect(New VersionRequestResult(version))
                        End If
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(CSOMRequestManager), "CollectFileVersions-innerexception", ex.Message)
                End Try
            Finally
                If ctx IsNot Nothing Then
                    ctx.Dispose()
                End If
            End Try

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(CSOMRequestManager), "CollectFileVersions-exception", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With strict set, only lists whose BaseType is 1 are reported; otherwise every successfully
    ''' parsed list is reported.
    ''' </summary>
    Friend Sub CollectList(request As ICollectInventoryRequest, web As SPWeb, strict As Boolean)
        'Step 1) Connecting to the site
        Dim clientContext As ClientContext
        Try
            clientContext = _versionsManager.CreateClientContext(web.Url)
            'End Step 1

            Try
                Dim listCollection As Microsoft.SharePoint.Client.ListCollection = clientContext.Web.Lists
                Dim lists As System.Collections.IEnumerable
                Try
                    ' Only SchemaXml is included; every later value (title, counts, template, ID)
                    ' is parsed from that XML.
                    lists = clientContext.LoadQuery(Of List)(listCollection.Include(Function(item) item.SchemaXml))
                    clientContext.ExecuteQuery()
                Catch webEx As Net.WebException
                    Dim webResponse As HttpWebResponse = TryCast(webEx.Response, HttpWebResponse)
                    ' Retries once, and only for HTTP 403 under a Federated provider. The retry
                    ' reuses the same context, and a second failure propagates out. Any other web
                    ' error is rethrown to the outer Catch.
                    If webResponse IsNot Nothing AndAlso webResponse.StatusCode = HttpStatusCode.Forbidden AndAlso _versionsManager.Provider = STSProvider.Federated Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(CSOMRequestManager), "CollectList - extend", "Retry", DateTime.Now)
                        _versionsManager.RefreshContext()
                        lists = clientContext.LoadQuery(Of List)(listCollection.Include(Function(item) item.SchemaXml))
                        clientContext.ExecuteQuery()
                    Else
                        Throw
                    End If
                End Try


                'Step 3) Iterating each list
                For Each ilist As List In lists
                    Try
                        ' Cancellation is checked before each list; lists already reported stay
                        ' reported.
                        If _versionsManager.CancelRequested Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(CSOMRequestManager), "CollectList", "User canceled the list enumeration process")
                            Exit For
                        End If

                        Dim xmlDoc As New System.Xml.XmlDocument()
                        xmlDoc.LoadXml(ilist.SchemaXml)
                        Dim rowsElement As System.Xml.XmlElement = xmlDoc.DocumentElement

                        Dim relativepath As String = SPUtility.GetAttributeValueAsString("RootFolder", rowsElement)

                        ' When the schema has no RootFolder attribute, an extra round trip loads
                        ' it. If that fails, relativepath stays empty and listUrl is just the
                        ' scheme and host.
                        If relativepath = "" Then
                            Try
                                clientContext.Load(ilist.RootFolder)
                                clientContext.ExecuteQuery()
                                Dim serverRelativeUrl As String

                                serverRelativeUrl = ilist.RootFolder.ServerRelativeUrl
                                relativepath = serverRelativeUrl
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(CSOMRequestManager), "CollectList", "serverRelativeUrl")
                            End Try

                        End If

                        Dim listTitle As String
                        listTitle = SPUtility.GetAttributeValueAsString("Title", rowsElement)
                        Dim _uri As Uri
                        Dim urlchar As String
                        _uri = New Uri(web.Url)
                        urlchar = _uri.GetLeftPart(UriPartial.Authority)
                        Dim listUrl As String = urlchar & relativepath

                        ' ItemCount falls back to 0 when the attribute is absent.
                        Dim baseResult As New InventoryRequestResult(1, listTitle, listUrl, web.Url, SPUtility.GetAttributeValueAsInteger("ItemCount", rowsElement, 0))
                        ' If either CInt conversion fails, the per-list Catch logs the error and
                        ' that list is skipped.
                        baseResult.ListType = CInt(SPUtility.GetAttributeValueAsString("ServerTemplate", rowsElement))
                        baseResult.BaseType = CInt(SPUtility.GetAttributeValueAsString("BaseType", rowsElement))
                        baseResult.ID = SPUtility.GetAttributeValueAsString("ID", rowsElement)
                        If strict Then
                            If baseResult.BaseType = 1 Then 'We are collecting document libraries alone in document level
                                request.OnCollect(baseResult)
                            End If
                        Else
                            request.OnCollect(baseResult)
                        End If
                    Catch ex As Exception
                        ' Per-list errors are logged and do not stop the loop over the remaining
                        ' lists.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManger", "CollectList", "inner loop", ex.Message)
                    End Try

                Next
                'End Step 3
            Finally
                If clientContext IsNot Nothing Then
                    clientContext.Dispose()
                End If
            End Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(CSOMRequestManager), "CollectList", ex.Message)
            ' Rethrown as a new Exception with only the message, so the caller loses the original
            ' exception type and stack trace.
            Throw New Exception(ex.Message)
        End Try

    End Sub
End Class
End Namespace
