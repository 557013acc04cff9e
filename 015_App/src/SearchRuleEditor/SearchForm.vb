' Receives collected search responses for the search form and either passes them on for display or
' stops further searching. A handler is built with the form, the request, the site URL and the
' service type, and its three properties return these values unchanged. Each call to OnCollect
' advances the form's progress indicator and checks whether the form is still searching.
Imports Pelvera.SharePoint.Remoting.Diagnostics
Imports System.Windows
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Search

Namespace SearchRuleEditor
Partial Public Class SearchForm
    Inherits System.Windows.Forms.Form

    Partial Private Class SearchResultHandler
        Implements ScopeModels.ISearchCallback

        Private ReadOnly ownerForm As SearchForm

        Private ReadOnly siteUrl As String

        Private ReadOnly searchRequest As ScopeModels.SearchRequest

        Private ReadOnly serviceType As Pelvera.SharePoint.Remoting.Search.SearchServiceType

        ''' <summary>
        ''' The delegate is bound to DisplayResults once, so every accepted response goes through
        ''' that method with its items, columns, total row count and more-results flag.
        ''' </summary>
        Private ReadOnly resultCallback As SearchResultsCallback = AddressOf DisplayResults


        Public Sub New(ByVal form As SearchForm, ByVal request As ScopeModels.SearchRequest, ByVal url As String,
            ByVal searchType As Pelvera.SharePoint.Remoting.Search.SearchServiceType)
            ownerForm = form
            searchRequest = request
            serviceType = searchType
            siteUrl = url
        End Sub

        Public Sub OnCollect(ByVal result As Collecting.CollectResult) Implements ScopeModels.ISearchCallback.OnCollect
            ' The cast sits before the Try, so an exception thrown here is not caught or logged by
            ' the handler below.
            Dim response As ScopeModels.SearchResponse = CType(CObj(result), ScopeModels.SearchResponse)
            Try
                ' Progress advances only while the updater is active, including for responses that
                ' arrive after the search has stopped.
                If ownerForm.processStatusUpdater.IsActive() Then
                    ownerForm.processStatusUpdater.Advance()
                End If
                ' Once the form is no longer searching, the response is dropped and every pending
                ' Search-type request is cancelled.
                If ownerForm.SearchInProgress Then
                    resultCallback.Invoke(response.Items(), response.Columns(), response.TotalRows(), response.HasMore())
                    Return
                End If
                ownerForm.Session.RequestManager.CancelRequests(RequestType.Search)

            Catch ex As System.Exception
                ' Only the exception message is logged, and the exception is not rethrown to the
                ' caller.
                Logging.LogProvider.GetInstance().WriteToLog(AdvancedSearchRuleWizard.StringResources.LogModuleName(), AdvancedSearchRuleWizard.StringResources.LogSearchContext(), ex.Message)
            End Try
        End Sub

        Public ReadOnly Property Url() As String Implements ScopeModels.ISearchCallback.Url
            Get
                Return siteUrl
            End Get
        End Property

        Public ReadOnly Property SearchQuery() As ScopeModels.SearchRequest Implements ScopeModels.ISearchCallback.SearchQuery
            Get
                Return searchRequest
            End Get
        End Property

        Public ReadOnly Property SearchServiceType() As Pelvera.SharePoint.Remoting.Search.SearchServiceType Implements ScopeModels.ISearchCallback.SearchServiceType
            Get
                Return serviceType
            End Get
        End Property
    End Class

End Class
End Namespace
