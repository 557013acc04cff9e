Imports Pelvera.SPListX.Exporting.Model

' Job 4, search export: the search is defined on the export wizard's search rule page (015
' App.Export.Forms.SearchRulePage); what the page saves is the task's search (TaskSettings.SearchRuleSettings),
' which the engine's search export and the trial search read.
Public Class SearchExportTests

    <Fact>
    Public Sub TheSearchDefinedOnThePageIsTheTasksSearch()
        Dim task As New TaskSettings()
        Using page As New App.Export.Forms.SearchRulePage("SearchRules", task)
            page.Load()
            page.AllKeywordTextBox.Text = " budget report "
            page.ExactPhraseTextBox.Text = "annual"
            page.ScopeTextBox.Text = "Documents"
            page.ResultTypeComboBox.SelectedItem = App.Export.Forms.FinalStr.strWord
            page.ORFilterOption.Checked = True
            Assert.True(page.Validate())
            page.Save()
        End Using

        Dim search As Pelvera.SharePoint.Remoting.UI.SearchRules = task.SearchRuleSettings
        Assert.Equal("budget report", search.AllKeywords)
        Assert.Equal("annual", search.ExactPhrase)
        Assert.Equal("Documents", search.Scope)
        ' The page's Word is the search model's Word documents (one result type for page, model and query).
        Assert.Equal(Pelvera.SharePoint.Remoting.Search.SearchResultType.WordDocuments, search.SearchResultsType)
        Assert.False(search.AndFilter)
    End Sub

End Class
