Imports Pelvera.DocKIT.Controls

' The mapping templates window (ActivityExport.MetadataMappingForm) as the importer's mapping page opens it, on the same
' wizard run as the page's own tests (ImporterMappingRunTests).
Partial Public Class ImporterMappingRunTests

    ''' <summary>
    ''' Job 6: the mapping page's manage-templates button (App/Filters/ColumnMappingPage.vb:511) opens the mapping templates
    ''' window; selecting a saved column mapping template lists its 17 system-property rows with the template's own values.
    ''' </summary>
    <Fact>
    Public Sub ManageTemplatesShowsTheSystemPropertyRowsOfTheSelectedTemplate()
        Dim template As MappingSettings = MappingSettings.LoadTemplate("Contracts")
        template.MetadataSettings.FileNameOption = NameOptions.FieldInternalName
        template.MetadataSettings.FileName = "%%Title%%.txt"
        template.Save()
        Dim task As New ImportModel.ContentSource(String.Empty, ServerTaskType)
        task.TaskName = "Contracts"
        task.MetadataFileName = _metadataFile.ToLower()
        task.Save()
        Dim configurator As New TaskWizard.TaskConfigurator With {.TaskName = "Contracts", .TaskType = ServerTaskType, .ApplicationPath = _root}
        Dim rows As New List(Of String())

        DriveWizard(configurator,
            Sub(page)
                If page.GetType().Name = "ColumnMappingPage" Then Find(Of Button)(page, "btnManageTemplates").PerformClick()
            End Sub,
            Sub(dialog)
                Dim window As ActivityExport.MetadataMappingForm = TryCast(dialog, ActivityExport.MetadataMappingForm)
                If window Is Nothing Then Return
                Dim templateNode As TreeNode = window.TemplateTreeView.Nodes(0).Nodes.Add("Contracts")
                window.TemplateTreeView.SelectedNode = templateNode
                rows.AddRange(window.ItemsToMapListView.Items.Cast(Of ListViewItem).Select(Function(item) item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(subItem) subItem.Text).ToArray()))
                window.Close()
            End Sub, New List(Of String))

        Assert.Equal(17, rows.Count)
        Assert.Contains(rows, Function(row) row.Contains("%%Title%%.txt"))
    End Sub

End Class
