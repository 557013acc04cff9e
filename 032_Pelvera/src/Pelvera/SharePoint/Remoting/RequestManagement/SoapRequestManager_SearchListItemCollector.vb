' Runs a SharePoint search query through either the enterprise search service (search.asmx) or the
' standard one (spsearch.asmx), chosen by SearchServiceType. Calls are asynchronous: OnCollect
' starts the query and then blocks on searchCompleted. Every error path here sets searchCompleted
' so the blocked caller returns, and completion handlers attached to the service object are
' expected to set it too. Follow-up requests rebuild the query from the saved start position and
' row limit, or cancel the pending call if a cancel was requested.
Imports System.Collections.Generic
Imports System.Threading
Imports System.Xml
Imports System.Web.Services.Protocols

Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SharePoint.Remoting.StandardSearchManagement

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class SoapRequestManager

        Partial Private Class SearchListItemCollector

            Private searchCollectRequest As ISearchCollectRequest
            Private requestManager As HttpRequestManager
            Private useExternalBase As Boolean

            Private enterprisesearchService As Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryService = Nothing
            Private standardSearchService As Pelvera.SharePoint.Remoting.StandardSearchManagement.QueryService = Nothing
            Private resultSet As DataSet = Nothing
            Private resultTable As DataTable = Nothing
            Private propertyId As String
            Private xmlNameSpaceManager As XmlNamespaceManager = Nothing
            Private groupXmlNodeList As XmlNodeList = Nothing
            Private groupNode As XmlNode = Nothing
            Private resultXmlNodeList As XmlNodeList = Nothing
            Private resultNode As XmlNode = Nothing
            Private knowledgeXmlDoc As XmlDocument = Nothing
            Private requestQuery As String = String.Empty
            ''' <summary>
            ''' Defaults apply until DoCollect copies RowLimit and StartAt from the request's query.
            ''' </summary>
            Private startIndex As Long = 1
            Private rowLimit As Long = 100
            Private startAtByUser As Long = 1

            ''' <summary>
            ''' Starts unsignalled, so OnCollect blocks until a completion or error path sets it.
            ''' </summary>
            Private searchCompleted As AutoResetEvent
            Private retry As Integer = 0
            Private resultRaw As XmlDocument
            Private columnResultXmlNodeList As XmlNodeList
            ''' <summary>
            ''' Shared with the other parts of the partial class as _hitPropertyValues, so both
            ''' names refer to one dictionary.
            ''' </summary>
            Private managedPropertyIdVsNames As Dictionary(Of String, String)
            Private nod As Integer = 0

            Public Sub New(requestManager As HttpRequestManager, collectRequest As ISearchCollectRequest, Optional extendedResult As Boolean = False)
                Me.requestManager = requestManager
                Me.searchCollectRequest = collectRequest
                Me.useExternalBase = extendedResult
                Me.managedPropertyIdVsNames = New Dictionary(Of String, String)
                Me.searchCompleted = New AutoResetEvent(False)
                ' SoapRequestManager.SearchListItemCollector.QueryCompletion/.StandardResults.vb read the same request, manager, signal and property
                ' table as _collectRequest, _searchRequestManager, _searchCompletedSignal and _hitPropertyValues.
                Me._collectRequest = collectRequest
                Me._searchRequestManager = requestManager
                Me._searchCompletedSignal = Me.searchCompleted
                Me._hitPropertyValues = Me.managedPropertyIdVsNames
            End Sub

            Public Sub OnCollect()

                ' Blocks the calling thread until some path sets searchCompleted; if none does,
                ' the caller waits indefinitely.
                Me.DoCollect(Me.searchCollectRequest)
                Me.searchCompleted.WaitOne()
            End Sub

            ''' <summary>
            ''' Cancels the pending asynchronous call on whichever service the request selects. If
            ''' that service was never created, the resulting exception is only logged.
            ''' </summary>
            Public Sub CancelCollect()
                Try
                    If Me.searchCollectRequest.SearchServiceType = Remoting.Search.SearchServiceType.EnterpriseSearch Then
                        Me.enterprisesearchService.CancelAsync(Nothing)
                    ElseIf Me.searchCollectRequest.SearchServiceType = Remoting.Search.SearchServiceType.StandardSearch Then
                        Me.standardSearchService.CancelAsync(Nothing)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "CancelCollect", ex.Message)
                End Try
            End Sub

            Public Sub ResumeCollect()

            End Sub

            ''' <summary>
            ''' Saves RowLimit and StartAt before building the query, so later pages can write them
            ''' back. The completion handler is attached before the request is sent, so the reply
            ''' cannot arrive unhandled.
            ''' </summary>
            Private Sub DoCollect(collectRequest As ISearchCollectRequest)
                Try
                    Me.rowLimit = collectRequest.SearchQuery.RowLimit
                    Me.startAtByUser = collectRequest.SearchQuery.StartAt
                    collectRequest.SearchQuery.BuildSearchQuery()
                    If collectRequest.SearchServiceType = Remoting.Search.SearchServiceType.EnterpriseSearch Then
                        Me.enterprisesearchService = New Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryService()
                        Me.attachedSearchService = Me.enterprisesearchService
                        Me.enterprisesearchService.Url = collectRequest.Url & "/_vti_bin/search.asmx"
                        Me.enterprisesearchService.Credentials = Me.requestManager.Credentials

                        ' Called after Credentials is assigned, so any configuration for this URL
                        ' is applied on top of the default credentials.
                        Me.requestManager.AssociateCredentialConfiguration(enterprisesearchService, collectRequest.Url)

                        AddHandler enterprisesearchService.QueryCompleted, New Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryCompletedEventHandler(AddressOf enterprisesearchService_QueryCompleted)
                        Me.SendCollectSearchResultRequest(collectRequest.SearchQuery.XmlString.ToString())
                    Else
                        Me.standardSearchService = New Pelvera.SharePoint.Remoting.StandardSearchManagement.QueryService()
                        Me.standardSearchService.Url = collectRequest.Url & "/_vti_bin/spsearch.asmx"
                        Me.standardSearchService.Credentials = Me.requestManager.Credentials

                        Me.requestManager.AssociateCredentialConfiguration(standardSearchService, collectRequest.Url)

                        AddHandler standardSearchService.QueryCompleted, New Remoting.StandardSearchManagement.QueryCompletedEventHandler(AddressOf standardSearchService_QueryCompleted)
                        Me.SendCollectStandardSearchRequestResult(collectRequest.SearchQuery.XmlString.ToString())
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "CollectSearchResult", ex.Message)
                    Me.searchCompleted.Set()
                End Try
            End Sub

            ''' <summary>
            ''' A failure while issuing the call sets searchCompleted, because no completion event
            ''' will follow it.
            ''' </summary>
            Private Sub SendCollectSearchResultRequest(requestQuery As String)
                Try
                    Me.enterprisesearchService.QueryAsync(requestQuery)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "SendCollectSearchResultRequest", ex.Message)
                    Me.searchCompleted.Set()
                End Try
            End Sub

            Private Sub SendCollectStandardSearchRequestResult(requestQuery As String)
                Try
                    Me.standardSearchService.QueryAsync(requestQuery)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "SendCollectStandardSearchRequestResult", ex.Message)
                    Me.searchCompleted.Set()
                End Try
            End Sub

            ''' <summary>
            ''' Writes the saved start position and row limit back into the query before rebuilding
            ''' its XML. If a cancel was requested, it cancels the pending call instead of sending;
            ''' that path does not set searchCompleted here.
            ''' </summary>
            Private Sub SendNextSearchResultRequest()
                Try
                    Me.searchCollectRequest.SearchQuery.StartAt = Me.startAtByUser
                    Me.searchCollectRequest.SearchQuery.RowLimit = Me.rowLimit
                    Me.searchCollectRequest.SearchQuery.BuildSearchQuery()
                    If Me.requestManager.CancelRequested Then
                        Me.CancelCollect()
                    Else
                        Me.SendCollectSearchResultRequest(Me.searchCollectRequest.SearchQuery.XmlString.ToString())
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "SendCollectSearchResultRequest", ex.Message)
                    Me.searchCompleted.Set()
                End Try
            End Sub

            ''' <summary>
            ''' Same sequence as the enterprise version, but it sends through the standard search
            ''' service.
            ''' </summary>
            Private Sub SendNextStandardSearchResultRequest()
                Try
                    Me.searchCollectRequest.SearchQuery.StartAt = Me.startAtByUser
                    Me.searchCollectRequest.SearchQuery.RowLimit = Me.rowLimit
                    Me.searchCollectRequest.SearchQuery.BuildSearchQuery()
                    If Me.requestManager.CancelRequested Then
                        Me.CancelCollect()
                    Else
                        Me.SendCollectStandardSearchRequestResult(Me.searchCollectRequest.SearchQuery.XmlString.ToString())
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager.SearchListItemCollector", "SendCollectSearchResultRequest", ex.Message)
                    Me.searchCompleted.Set()
                End Try
            End Sub

        End Class

    End Class

End Namespace
