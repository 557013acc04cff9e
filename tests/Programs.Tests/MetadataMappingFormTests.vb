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

    ''' <summary>
    ''' Job 6: in the mapping templates window, the approval rows' alternate values (column 3) typed for a column mapping
    ''' template are saved by the Save button each from its own row: the folder's and the file's approver comment rows keep
    ''' their own alternate comment, not the status row's.
    ''' </summary>
    <Fact>
    Public Sub ManageTemplatesSavesTheApproverCommentsAlternateValues()
        MappingSettings.LoadTemplate("Contracts").Save()
        Dim task As New ImportModel.ContentSource(String.Empty, ServerTaskType)
        task.TaskName = "Contracts"
        task.MetadataFileName = _metadataFile.ToLower()
        task.Save()
        Dim configurator As New TaskWizard.TaskConfigurator With {.TaskName = "Contracts", .TaskType = ServerTaskType, .ApplicationPath = _root}

        DriveWizard(configurator,
            Sub(page)
                If page.GetType().Name = "ColumnMappingPage" Then Find(Of Button)(page, "btnManageTemplates").PerformClick()
            End Sub,
            Sub(dialog)
                Dim window As ActivityExport.MetadataMappingForm = TryCast(dialog, ActivityExport.MetadataMappingForm)
                If window Is Nothing Then Return
                window.TemplateTreeView.SelectedNode = window.TemplateTreeView.Nodes(0).Nodes.Add("Contracts")
                ' Rows 6 and 7: the folder's approval status and approver comment; rows 14 and 15: the file's.
                window.ItemsToMapListView.Items(6).SubItems(3).Text = "Folder approved"
                window.ItemsToMapListView.Items(7).SubItems(3).Text = "Folder checked by legal"
                window.ItemsToMapListView.Items(14).SubItems(3).Text = "File approved"
                window.ItemsToMapListView.Items(15).SubItems(3).Text = "File checked by legal"
                window.SaveToolStripButton.PerformClick()
                window.Close()
            End Sub, New List(Of String))

        Dim saved = MappingSettings.LoadTemplate("Contracts").MetadataSettings
        Assert.Equal("Folder approved", saved.AlternateFolderContentApprovalStatus)
        Assert.Equal("Folder checked by legal", saved.AlternateFolderContentApprovalStatusComment)
        Assert.Equal("File approved", saved.AlternateFileContentApprovalStatus)
        Assert.Equal("File checked by legal", saved.AlternateFileContentApprovalStatusComment)
    End Sub

    ''' <summary>
    ''' Job 6: the copy-template dialog (SharePointConnection.RenameDocumentForm, as the mapping templates window's
    ''' CopyTemplateNode opens it for a column mapping template) takes a new name that no template has.
    ''' </summary>
    <Fact>
    Public Sub CopyTemplateDialogTakesAFreeName()
        Using dialog As New SharePointConnection.RenameDocumentForm("Contracts", False, 0)
            dialog.Show()
            CType(dialog.GetType().GetProperty("txtDestinationName", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(dialog), TextBox).Text = "Contracts copy"
            CType(dialog.AcceptButton, Button).PerformClick()
            Assert.Equal("Contracts copy", dialog.DestinationName)
        End Using
    End Sub

End Class
