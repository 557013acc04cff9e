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

    <Fact>
    Public Sub APropertyConditionAddedOnThePageIsSavedWithTheSearch()
        Dim task As New TaskSettings()
        Using host As New Form()
            Dim page As New App.Export.Forms.SearchRulePage("SearchRules", task)
            page.Dock = DockStyle.Fill
            host.Controls.Add(page)
            host.Show()
            page.Load()
            ' The user picks a property (a committed choice enables Add and offers its operators),
            ' an operator and a value, then adds the condition.
            page.PropertiesComboBox.SelectedIndex = 0
            GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(page.PropertiesComboBox, New Object() {EventArgs.Empty})
            page.OperatorComboBox.SelectedIndex = 0
            page.ValueText.Text = "Reports"
            page.AddPropertyButton.PerformClick()
            page.Save()
        End Using

        Dim search As Pelvera.SharePoint.Remoting.UI.SearchRules = task.SearchRuleSettings
        Assert.Equal(1, search.Rules.Count)
        Assert.Equal(1, search.PropertyCollection.Count)
        Assert.Equal("Reports", search.PropertyCollection(0).value)
    End Sub

End Class
