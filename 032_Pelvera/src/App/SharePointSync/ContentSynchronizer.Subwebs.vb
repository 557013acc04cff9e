' Walks SharePoint site hierarchies through the client object model and reports each web URL to a
' callback. CrawlSubwebs descends depth-first through the subwebs visible to the current user and
' runs CollectWebProperty for every URL it reports. EnumerateSubwebs lists only the direct subwebs
' of the dialog's URL and wraps the results in OnPrepareCollect and OnEndCollect. Both methods
' share one recovery path: a 403 WebException under federated sign-in is logged as an expired
' token, the provider reloads its federated context, and the same query runs once more on the
' existing client context. A failure on one subweb is logged and the loop moves on.
Imports System.Net
Imports App.SharePointSync.ResourceStrings
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

Namespace App.SharePointSync
Partial Public Class ContentSynchronizer

    ''' <summary>
    ''' isStart decides whether the root web itself is reported. Recursive calls pass False because
    ''' the parent loop has already reported that subweb. Each level opens its own client context
    ''' for its own URL.
    ''' </summary>
    Friend Sub CrawlSubwebs(ByVal operationDialog As IUrlCollectCallback, ByVal siteCollectionUrl As String, ByVal isStart As Boolean, _
                                  Optional ByVal isOnlySiteListener As Boolean = False)
        Using clientContext As ClientContext = _contextProvider.GetClientContext(siteCollectionUrl)

            Dim site As Web = clientContext.Web
            ' This only builds the query. Nothing is fetched until ExecuteQuery runs, which is why
            ' the WebException handling wraps ExecuteQuery and not this line.
            Dim webs As WebCollection = site.GetSubwebsForCurrentUser(New SubwebQuery())
            Dim Web_Collection As IEnumerable
            Try
                Dim UncorrectedUrl As String = siteCollectionUrl
                UncorrectedUrl = SharePointConnection.SafeUnescapeUrl(siteCollectionUrl)
                Dim TargetAddress As New System.Uri(UncorrectedUrl) 'generate authority part from siteCollectionUrl 
                Dim SiteCollectionName As String = TargetAddress.GetLeftPart(UriPartial.Authority)

                Web_Collection = clientContext.LoadQuery(webs.Include(Function(tw) tw.Title, Function(tw) tw.ServerRelativeUrl))
                clientContext.ExecuteQuery()
                If isStart Then
                    ' Reports the root web with an empty parent and zero counts, then collects its
                    ' properties under the same URL.
                    operationDialog.OnCollect(New CollectResultBatch(String.Format(LogMessages.UrlFormat(), SiteCollectionName.Trim.TrimEnd("/"), site.ServerRelativeUrl), "", 0, 0, 0))
                    CollectWebProperty(operationDialog, String.Format(LogMessages.UrlFormat(), SiteCollectionName.Trim.TrimEnd("/"), site.ServerRelativeUrl), isOnlySiteListener)
                End If
            Catch ex As WebException
                Dim wpe As HttpWebResponse = DirectCast(ex.Response, HttpWebResponse)
                If wpe IsNot Nothing AndAlso wpe.StatusCode = HttpStatusCode.Forbidden AndAlso _contextProvider.StsProvider = StsProvider.Federated Then
                    'The error is caused because the token is expired.  
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogMessages.LogSource(), LogMessages.ErrorCategory(), LogMessages.TokenExpiredMessage(), Date.Now)
                    ' The reload happens before the query is sent again. The retry reuses the
                    ' clientContext created before the reload and has no handler of its own, so a
                    ' second failure propagates.
                    _contextProvider.ReloadFederatedContext()
                    clientContext.Load(webs)
                    Web_Collection = clientContext.LoadQuery(webs.Include(Function(tw) tw.Title, Function(tw) tw.ServerRelativeUrl))
                    clientContext.ExecuteQuery()
                    If isStart Then
                        Dim SiteCollectionName As String = New System.Uri(SharePointConnection.SafeUnescapeUrl(siteCollectionUrl)).GetLeftPart(UriPartial.Authority)
                        operationDialog.OnCollect(New CollectResultBatch(String.Format(LogMessages.UrlFormat(), SiteCollectionName.Trim.TrimEnd("/"), site.ServerRelativeUrl), "", 0, 0, 0))
                        CollectWebProperty(operationDialog, String.Format(LogMessages.UrlFormat(), SiteCollectionName.Trim.TrimEnd("/"), site.ServerRelativeUrl), isOnlySiteListener)
                    End If
                End If
            End Try
            Try

                For Each subWeb As Web In Web_Collection
                    Try
                        ' The busy flag is checked before each subweb, so a stop request ends this
                        ' level at once. Exit Sub inside Using still disposes the context, and
                        ' each parent level sees the flag on its next iteration.
                        If _contextProvider.IsCollectionBusy Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogMessages.LogSource(), LogMessages.InformationCategory(), LogMessages.CollectionStoppedMessage())
                            Exit Sub
                        End If

                        Dim UncorrectedUrl As String = siteCollectionUrl
                        UncorrectedUrl = SharePointConnection.SafeUnescapeUrl(siteCollectionUrl)
                        Dim TargetAddress As New System.Uri(UncorrectedUrl)
                        Dim SiteCollectionName As String = TargetAddress.GetLeftPart(UriPartial.Authority)

                        'Obtaining the web properties
                        operationDialog.OnCollect(New CollectResultBatch(String.Format(LogMessages.UrlFormat(), SiteCollectionName.Trim.TrimEnd("/"), subWeb.ServerRelativeUrl), siteCollectionUrl.Trim.TrimEnd("/"), 0, 0, 0))
                        'web's administration properties
                        Me.CollectWebProperty(operationDialog, String.Format(LogMessages.UrlFormat(), SiteCollectionName.Trim.TrimEnd("/"), subWeb.ServerRelativeUrl), isOnlySiteListener)
                        'Obtaining the subwebs
                        Me.CrawlSubwebs(operationDialog, String.Format(LogMessages.UrlFormat(), SiteCollectionName.Trim.TrimEnd("/"), subWeb.ServerRelativeUrl), False, isOnlySiteListener)
                    Catch ex As Exception
                        ' Any exception that escapes a recursive call also lands here. It is
                        ' logged and the crawl continues with the next sibling.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogMessages.LogSource(), LogMessages.ErrorCategory(), LogMessages.WebCollectFailedMessage(), ex.Message)
                    End Try
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogMessages.LogSource(), LogMessages.ErrorCategory(), ex.Message)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Lists a single level and does not recurse. Unlike CrawlSubwebs, a WebException outside the
    ''' token case is rethrown to the caller.
    ''' </summary>
    Friend Sub EnumerateSubwebs(operationDialog As ICollectProgress)
        Using clientContext As ClientContext = _contextProvider.GetClientContext(operationDialog.Url)

            Dim site As Web = clientContext.Web
            Dim webs As WebCollection = site.GetSubwebsForCurrentUser(New SubwebQuery())
            Dim Sites As IEnumerable

            Try
                clientContext.Load(webs)
                If _contextProvider.SharePointVersion > 2 Then
                    Sites = clientContext.LoadQuery(webs.Include(Function(tw) tw.Title, Function(tw) tw.WebTemplate, Function(tw) tw.ServerRelativeUrl, Function(tw) tw.Configuration))
                Else
                    Sites = clientContext.LoadQuery(webs.Include(Function(tw) tw.Title, Function(tw) tw.ServerRelativeUrl))
                End If

                clientContext.ExecuteQuery()
            Catch ex As WebException
                Dim wpe As HttpWebResponse = DirectCast(ex.Response, HttpWebResponse)
                If wpe IsNot Nothing AndAlso wpe.StatusCode = HttpStatusCode.Forbidden AndAlso _contextProvider.StsProvider = StsProvider.Federated Then
                    'The error is caused because the token is expired.   
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogMessages.LogSource(), LogMessages.ErrorCategory(), LogMessages.TokenExpiredMessage(), Date.Now)
                    _contextProvider.ReloadFederatedContext()
                    clientContext.Load(webs)
                    If _contextProvider.SharePointVersion > 2 Then
                        Sites = clientContext.LoadQuery(webs.Include(Function(tw) tw.Title, Function(tw) tw.WebTemplate, Function(tw) tw.ServerRelativeUrl, Function(tw) tw.Configuration))
                    Else
                        Sites = clientContext.LoadQuery(webs.Include(Function(tw) tw.Title, Function(tw) tw.ServerRelativeUrl))
                    End If

                    clientContext.ExecuteQuery()
                Else
                    Throw
                End If
            End Try
            Try
                operationDialog.OnPrepareCollect(webs.Count)


                Dim UncorrectedUrl As String

                For Each subWeb As Web In Sites
                    Try
                        ' When _hasRetried is set, the loop stops without calling OnEndCollect.
                        ' Exit Sub still runs the Finally block, which clears the flag so the next
                        ' call starts fresh.
                        If _hasRetried Then
                            Exit Sub
                        End If

                        UncorrectedUrl = operationDialog.Url
                        UncorrectedUrl = SharePointConnection.SafeUnescapeUrl(operationDialog.Url)
                        Dim TargetAddress As New System.Uri(UncorrectedUrl) 'generate authority part from siteCollectionUrl 
                        Dim SiteCollectionName As String = TargetAddress.GetLeftPart(UriPartial.Authority)

                        'Obtaining the web properties
                        Dim strConfigurationTemplate As String = ""

                        If _contextProvider.SharePointVersion > 2 Then
                            ' Joins the template and the configuration number with the separator.
                            ' For example, template "STS" with configuration 0 gives "STS", the
                            ' separator, then "0".
                            strConfigurationTemplate = subWeb.WebTemplate & LogMessages.ConfigurationSeparator() & subWeb.Configuration.ToString
                        End If
                        ' Unlike CrawlSubwebs, the authority is used here without trimming.
                        operationDialog.OnCollect(New WebCollectResult(subWeb.Title, String.Format(LogMessages.UrlFormat(), SiteCollectionName, subWeb.ServerRelativeUrl), strConfigurationTemplate))
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogMessages.LogSource(), LogMessages.ErrorCategory(), LogMessages.WebCollectFailedMessage(), ex.Message)
                    End Try
                Next

                ' Reached only when the loop finishes. An exception from OnPrepareCollect skips
                ' straight to the log, and OnEndCollect is not called.
                operationDialog.OnEndCollect()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogMessages.LogSource(), LogMessages.ErrorCategory(), ex.Message)
            Finally
                If _hasRetried Then
                    ' Resets the retry flag whether the enumeration completed, failed or stopped
                    ' early.
                    _hasRetried = False
                End If
            End Try

        End Using
    End Sub


End Class
End Namespace
