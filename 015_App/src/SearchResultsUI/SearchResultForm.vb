' A collector object carries a search query, URL and service type for the remoting search layer
' and takes results back through OnCollect. On each result it first clears a waiting-on-cancel
' status on the owning form. It then either passes the result's parts to loadResultsHandler, if
' the form is still waiting for results, or cancels pending list-data requests.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Search
Imports ICollector = Pelvera.SharePoint.Remoting.Search.ISearchCollectRequest
Imports RemoteResult = Pelvera.SharePoint.Remoting.RequestManagement.RequestResult
Imports QueryInfo = Pelvera.SharePoint.Remoting.Search.Query
Imports CollectResult = Pelvera.SharePoint.Remoting.Search.SearchRequestResult

Namespace SearchResultsUI
Partial Public Class SearchResultForm
    Inherits Form


    Partial Private Class SearchCollector : Implements ICollector

        ''' <summary>
        ''' These four values are fixed at construction and returned unchanged by the ICollector
        ''' properties below.
        ''' </summary>
        Private ReadOnly m_form As SearchResultForm
        Private ReadOnly m_query As QueryInfo
        Private ReadOnly m_url As String
        Private ReadOnly m_serviceType As SearchServiceType

        Public Sub New(ByVal form As SearchResultForm, ByVal query As QueryInfo, ByVal url As String, ByVal serviceType As SearchServiceType)
            Me.m_form = form
            Me.m_query = query
            Me.m_serviceType = serviceType
            Me.m_url = url
        End Sub

        Public Sub OnCollect(ByVal result As RemoteResult) Implements ICollector.OnCollect

            ' The cast sits outside the Try, so a result that is not a CollectResult raises
            ' InvalidCastException to the caller instead of being logged.
            Dim val As CollectResult = DirectCast(CObj(result), CollectResult)
            Try

                If m_form.processStatusUpdater.IsSearchWaitCancel() Then
                    m_form.processStatusUpdater.Reset()
                End If

                ' When the form has stopped waiting, the result is dropped and outstanding
                ' SharePointListDataOperation requests are cancelled instead.
                If m_form.waitingForResults Then
                    loadResultsHandler.Invoke(val.GetSearchResult(), val.GetLocationUrls(), val.GetMultipleValuefields(), val.GetSearchCountInServer())
                Else
                    m_form.remotingClient.RequestManager.CancelRequest(RequestType.SharePointListDataOperation)
                End If

            Catch ex As Exception
                ' Only the exception message is logged, and nothing is rethrown, so the caller
                ' continues as if the result was handled.
                Logging.LogManager.Instance().WriteToLog(App.Export.Forms.ReportStrings.UI_Message__FailedToLoad(), App.Export.Forms.ReportStrings.UI_title_LoadingError(), ex.Message)
            End Try

        End Sub

        Public ReadOnly Property Url() As String Implements ICollector.Url
            Get
                Return m_url
            End Get
        End Property

        Public ReadOnly Property SearchQuery() As QueryInfo Implements ICollector.SearchQuery
            Get
                Return m_query
            End Get
        End Property

        Public ReadOnly Property SearchServiceType() As SearchServiceType Implements ICollector.SearchServiceType
            Get
                Return m_serviceType
            End Get
        End Property
    End Class

End Class
End Namespace
