' Talks to the SharePoint search web services over SOAP for a SoapRequestManager. It finds which
' search endpoint a site answers on, reads managed properties and scopes from the search metadata,
' and hands result collection to a SOAP or REST collector depending on the server version. Each
' SOAP method builds its own QueryService proxy against the site URL, applies the shared
' Credentials, lets httpManager attach its credential configuration before the call, and disposes
' the proxy in Finally. Failures are written to the error log rather than thrown, so callers get
' partial or empty results instead of exceptions.
Imports System.Web.Services.Protocols
Imports Pelvera.SharePoint.Remoting.EnterpriseSearchManagement
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Class SoapRequestManager
        Friend Function GetSearchService(ByVal request As IServiceRequest) As IService
            Dim errorMessage As String = Nothing
            Dim searchClient As QueryService = Nothing
            ' The cast happens before the Try, so a request that is not an ISearchServiceRequest
            ' raises InvalidCastException straight to the caller.
            Dim searchRequest As ISearchServiceRequest = CType(request, ISearchServiceRequest)
            Dim status As String = String.Empty
            Dim serviceType As SearchServiceType = SearchServiceType.None
            Try
                searchClient = New QueryService
                searchClient.Url = searchRequest.Url & "/_vti_bin/search.asmx"
                searchClient.Credentials = Credentials
                httpManager.AssociateCredentialConfiguration(searchClient, searchRequest.Url)
                ' Status is the probe: if search.asmx answers, the site counts as enterprise
                ' search and the fallback below is skipped.
                status = searchClient.Status()
                serviceType = SearchServiceType.EnterpriseSearch
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetSearchService", "Enterprise search detection failed", ex.Message)

                Try
                    ' Falls back to spsearch.asmx on the same proxy, which keeps the credentials
                    ' and configuration set above; if this also fails, serviceType stays None.
                    searchClient.Url = searchRequest.Url & "/_vti_bin/spsearch.asmx"
                    status = searchClient.Status()
                    serviceType = SearchServiceType.StandardSearch
                Catch ex2 As Exception
                    errorMessage = ex2.Message

                    ' Inner-exception markers become blank lines, so "A ---> B" reads as "A ", two
                    ' newlines, then " B".
                    If ex2.Message.Contains("--->") Then
                        errorMessage = ex2.Message.Replace("--->", ControlChars.NewLine & ControlChars.NewLine)
                    End If

                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetSearchService", "Standard search detection also failed", ex2.Message)
                End Try
            Finally
                If (Not (searchClient Is Nothing)) Then
                    searchClient.Dispose()
                    searchClient = Nothing
                End If
            End Try

            ' Online is a case-insensitive match on "ONLINE", so "online" counts, while an empty
            ' status from a failed probe gives False; errorMessage is non-null only when both
            ' probes failed.
            Return New Pelvera.SharePoint.Remoting.Search.SearchService(httpManager, searchRequest.Url, serviceType, String.Compare(status, "ONLINE", True) = 0, errorMessage)
        End Function

        Friend Sub CollectManagedProperties(ByVal request As IManagedPropertyCollectRequest)
            Dim searchClient As QueryService = Nothing
            Try
                searchClient = New QueryService()
                searchClient.Url = request.Url & "/_vti_bin/search.asmx"
                searchClient.Credentials = Credentials
                httpManager.AssociateCredentialConfiguration(searchClient, request.Url)

                ' The first table of GetSearchMetadata holds managed properties; CollectScopes
                ' reads the second table of the same call.
                Dim metadataTable As DataTable = searchClient.GetSearchMetadata.Tables(0)

                If Not metadataTable Is Nothing And metadataTable.Rows.Count > 0 Then
                    For Each row As DataRow In metadataTable.Rows
                        ' Columns are read by position, three strings then two booleans. Rows are
                        ' handed over one at a time, so rows already delivered remain if a later
                        ' conversion throws.
                        request.OnCollect(New ManagedPropertyRequestResult(CType(row(0), String), CType(row(1), String), CType(row(2), String), CType(row(3), Boolean), CType(row(4), Boolean)))
                    Next
                End If
            Catch ex As SoapException
                ' SOAP faults log the server's detail text when one was supplied, otherwise the
                ' message again.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectManagedProperties", ex.Message, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message))

            Catch exc As System.ServiceModel.FaultException(Of System.ServiceModel.ExceptionDetail)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectManagedProperties", exc.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectManagedProperties", ex.Message)
            Finally
                If (Not (searchClient Is Nothing)) Then
                    searchClient.Dispose()
                    searchClient = Nothing
                End If
            End Try
        End Sub

        Friend Sub CollectScopes(ByVal request As IScopeCollectRequest)
            Dim searchClient As QueryService = Nothing

            Try
                searchClient = New QueryService()
                searchClient.Url = request.Url & "/_vti_bin/search.asmx"
                searchClient.Credentials = Credentials
                httpManager.AssociateCredentialConfiguration(searchClient, request.Url)

                Dim scopeTable As DataTable = searchClient.GetSearchMetadata.Tables(1)
                If Not scopeTable Is Nothing And scopeTable.Rows.Count > 0 Then
                    For Each row As DataRow In scopeTable.Rows
                        ' Only the first two columns are used; the third constructor argument is
                        ' always empty here.
                        request.OnCollect(New ScopeRequestResult(CType(row(0), String), CType(row(1), String), String.Empty))
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectScopes", ex.Message)
            Finally
                If (Not (searchClient Is Nothing)) Then
                    searchClient.Dispose()
                    searchClient = Nothing
                End If
            End Try
        End Sub

        Friend Sub CollectSearchResult(ByVal request As ISearchCollectRequest, Optional ByVal collectAll As Boolean = False)
            Dim soapCollector As SoapRequestManager.SearchListItemCollector = Nothing
            Dim restCollector As RestRequestManager = Nothing
            Try
                ' Servers at or below SharePoint 2010 are queried with the SOAP collector; later
                ' versions use the REST manager.
                If httpManager.VersionFamily <= SPVersionFamily.SharePoint2010 Then
                    soapCollector = New SoapRequestManager.SearchListItemCollector(httpManager, request, collectAll)
                    ' Kept in a field while it runs, so other members of the class can reach the
                    ' running SOAP collector; the REST path sets no such field.
                    activeSearchCollector = soapCollector

                    ' A cancel requested before this point skips collection entirely and leaves
                    ' the request with no results.
                    If Not httpManager.CancelRequested Then
                        soapCollector.OnCollect()
                    End If
                Else
                    restCollector = New RestRequestManager(httpManager, request, collectAll)

                    If Not httpManager.CancelRequested Then
                        restCollector.OnCollect()
                    End If
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectSearchResult", ex.Message)
            Finally
                ' Only the locals are cleared; activeSearchCollector still refers to the last SOAP
                ' collector.
                If (Not (soapCollector Is Nothing)) Then
                    soapCollector = Nothing
                End If
                If (Not (restCollector Is Nothing)) Then
                    restCollector = Nothing
                End If
            End Try
        End Sub
    End Class
End Namespace
