' The trial search of the search rule page (App.Export.Forms.SearchRulePage.vb:472,
' `New SearchResultsUI.SearchResultForm(taskSettings).ShowDialog()`): the first commit holds only the form's nested
' collector (SearchResultsUI/SearchResultForm.vb). The rest of the form is written from that caller and the collector:
' it connects to the task's source site, sends the task's search to the site's search service through the collector,
' and lists each result the collector hands on; Credentials is the sign-in the trial search runs with (the search
' export page and the items editor set it).
Imports System.Net
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SPListX.Exporting.Model

Namespace SearchResultsUI

Partial Public Class SearchResultForm

    Public Shared Property Credentials As ICredentials

    Private ReadOnly taskSettings As TaskSettings
    Private ReadOnly resultsListView As New ListView()
    Friend WithEvents processStatusUpdater As New WizardViews.ProcessStatusReporter(True)
    ''' <summary>True while the form waits for results; the collector drops results that arrive after.</summary>
    Friend waitingForResults As Boolean
    ''' <summary>The connected source web.</summary>
    Friend remotingClient As SPWeb
    Private query As Search.Query

    Private Delegate Sub AddResultDelegate(ByVal result As Search.SearchRequestResult, ByVal locationUrl As String)

    Public Sub New(ByVal taskSettings As TaskSettings)
        Me.taskSettings = taskSettings
        Text = ApplicationInfo.Title
        Size = New Drawing.Size(640, 400)
        StartPosition = FormStartPosition.CenterParent
        resultsListView.Dock = DockStyle.Fill
        resultsListView.View = View.Details
        resultsListView.FullRowSelect = True
        resultsListView.Columns.Add(NameOf(Search.SearchRequestResult.Title), 200)
        resultsListView.Columns.Add(NameOf(Search.SearchRequestResult.Path), 300)
        resultsListView.Columns.Add(NameOf(Search.SearchRequestResult.ModifiedDate), 120)
        Controls.Add(resultsListView)
    End Sub

    ''' <summary>Connects to the task's source site and runs the search behind the status dialog.</summary>
    Private Sub OnFormShown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            Dim site As SiteDetails = taskSettings.SourceSite
            Dim credential As ICredentials = If(Credentials, CredentialCache.DefaultCredentials)
            Dim manager As New HttpRequestManager(credential, AppConfiguration.GetApplicationName(), site.AuthenticationMode, site.Provider, Me)
            remotingClient = manager.Connect(site.URL)
            Dim rules As UI.SearchRules = taskSettings.SearchRuleSettings
            query = remotingClient.CreateKeywordQuery(remotingClient.AssociatedSearchService)
            query.QueryString = String.Join(" ", rules.Rules.Select(Function(rule) rule.InternalRule))
            query.ResultType = rules.SearchResultsType
            query.RowLimit = rules.rowLimit
            query.EnableStemming = rules.EnableStemming
            query.TrimDuplicates = rules.TrimDuplicates
            query.IncludeRelevanceResults = rules.IncludeRelevanceResults
            waitingForResults = True
            processStatusUpdater.Run(Me, NameOf(Search), Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            waitingForResults = False
        End Try
    End Sub

    Private Sub OnSearch(ByVal sender As Object, ByVal e As WizardViews.ActionEventArgs) Handles processStatusUpdater.StatusChanged
        Dim collector As New SearchCollector(Me, query, remotingClient.Url, remotingClient.AssociatedSearchService.ServiceType)
        remotingClient.RequestManager.SendRequest(RequestType.CollectSearchResult, collector)
    End Sub

    ''' <summary>Lists a result (on the window's thread).</summary>
    Friend Sub AddResult(ByVal result As Search.SearchRequestResult, ByVal locationUrl As String)
        If InvokeRequired Then
            Invoke(New AddResultDelegate(AddressOf AddResult), result, locationUrl)
            Return
        End If
        Dim item As ListViewItem = resultsListView.Items.Add(result.Title)
        item.SubItems.Add(locationUrl)
        item.SubItems.Add(result.ModifiedDate.ToString())
    End Sub

    Partial Private Class SearchCollector

        Private Delegate Sub LoadResultsDelegate(ByVal result As Search.SearchRequestResult, ByVal locationUrl As String, ByVal multipleValueFields As String(), ByVal countInServer As Long)

        Private ReadOnly loadResultsHandler As LoadResultsDelegate = AddressOf LoadResults

        Private Sub LoadResults(ByVal result As Search.SearchRequestResult, ByVal locationUrl As String, ByVal multipleValueFields As String(), ByVal countInServer As Long)
            m_form.AddResult(result, locationUrl)
        End Sub

    End Class

End Class

End Namespace
