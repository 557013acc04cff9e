' Receives search results one at a time for a SearchForm through ISearchCallback. A
' SearchCollector is built with the form, query, site URL and service type, and returns them
' unchanged through its read-only properties. For each result, any pending status update on the
' form is applied first. The result is then added as a row while the form's isSearching flag is
' set; otherwise a stop-search request is sent.
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace SharePointSearch
Public Class SearchForm

    Private Class SearchCollector
        Implements ISearchCallback

        Private ReadOnly parentForm As SearchForm

        Private ReadOnly searchQueryData As SearchQuery

        Private ReadOnly serviceTypeValue As SearchServiceType

        Private ReadOnly siteUrl As String
        Public Sub New(ByVal form As SearchForm, ByVal query As SearchQuery, ByVal url As String, ByVal serviceType As SearchServiceType)
            parentForm = form
            searchQueryData = query
            serviceTypeValue = serviceType
            siteUrl = url
        End Sub

        ''' <summary>
        ''' Exceptions from the status update, the row invoke or the stop request are written to the
        ''' log and not rethrown to the caller.
        ''' </summary>
        Public Sub OnCollect(ByVal result As SearchCollectionResult) Implements ISearchCallback.OnCollect
            Dim rowCollected As SearchResponse = CType(result, SearchResponse)
            Try
                If parentForm.processStatusUpdater.HasPendingStatus() Then
                    parentForm.processStatusUpdater.UpdateStatus()
                End If
                If parentForm.isSearching Then
                    addResultRow.Invoke(rowCollected.GetTitle(), rowCollected.GetPath(), rowCollected.GetFileType(), rowCollected.GetLastModified())
                Else
                    ' Once isSearching is cleared, each later result is dropped rather than shown
                    ' and issues StopSearch again.
                    parentForm.remotingClient.RequestManager.SetRequest(RequestType.StopSearch)
                End If
            Catch e As System.Exception
                AppServices.GetInstance().WriteToLog(MetadataExportPages.ResourceText.SearchLogSource(), MetadataExportPages.ResourceText.SearchLogContext(), e.Message)
            End Try
        End Sub

        Public ReadOnly Property Url As String Implements ISearchCallback.Url
            Get
                Return siteUrl
            End Get
        End Property

        Public ReadOnly Property SearchQuery As SearchQuery Implements ISearchCallback.SearchQuery
            Get
                Return searchQueryData
            End Get
        End Property

        Public ReadOnly Property SearchServiceType As SearchServiceType Implements ISearchCallback.SearchServiceType
            Get
                Return serviceTypeValue
            End Get
        End Property

    End Class

End Class
End Namespace
