Imports System.IO
Imports System.Windows.Forms

' Job 5 of the migrator UI (039), the mapping templates window (ActivityLogExport.MappingSettingsForm) from the publish
' wizard's mapping templates page (start → wizard → page → edit templates): a column mapping template picked in the tree
' shows its column list on the mapping page; Add opens the column mapping dialog (ColumnMappingForm), whose Set hands the
' mapping to the window's list; Save writes it into the template; the row's Edit opens the column editor
' (MappingEditorForm) on it. The window lists the saved templates through its
' reporter under hidden key names (none is listed here), so the test puts the saved template's node in as that listing would.
Public Class MappingSettingsFormTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _folder)
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", _folder)
        Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text).ErrorLogPath = Path.GetTempPath()
    End Sub

    <Fact>
    Public Sub AddedColumnMappingIsListedAndSavedIntoTheTemplate()
        Pelvera.XPlica.MappingSettings.CreateInstance("Contoso columns", False).Save()
        Dim standardRows As Integer = -1
        Dim listed As New List(Of String)
        Dim edited As String = Nothing
        ' The column mapping dialog is modal inside the window: a timer of its own works it.
        Dim dialogTimer As New Timer With {.Interval = 200}
        AddHandler dialogTimer.Tick, Sub()
                                         Dim dialog As ActivityLogExport.ColumnMappingForm = Application.OpenForms.OfType(Of ActivityLogExport.ColumnMappingForm)().SingleOrDefault()
                                         If dialog Is Nothing Then Return
                                         dialogTimer.Stop()
                                         Try
                                             dialog.CboDestination.Text = "Department"
                                             dialog.CboMetadataSource.Text = "Dept"
                                             dialog.SetValueButton.PerformClick()
                                         Finally
                                             dialog.Close()
                                         End Try
                                     End Sub
        Dim editorTimer As New Timer With {.Interval = 200}
        AddHandler editorTimer.Tick, Sub()
                                         Dim editor As ActivityLogExport.MappingEditorForm = Application.OpenForms.OfType(Of ActivityLogExport.MappingEditorForm)().SingleOrDefault()
                                         If editor Is Nothing Then Return
                                         editorTimer.Stop()
                                         edited = editor.DestinationTextBox.Text
                                         editor.Close()
                                     End Sub
        Dim windowTimer As New Timer With {.Interval = 200}
        AddHandler windowTimer.Tick, Sub()
                                         Dim window As ActivityLogExport.MappingSettingsForm = Application.OpenForms.OfType(Of ActivityLogExport.MappingSettingsForm)().SingleOrDefault()
                                         If window Is Nothing OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "StatusDialog") Then Return
                                         windowTimer.Stop()
                                         Try
                                             window.NavigationTreeView.Nodes(3).Nodes.Add("Contoso columns", "Contoso columns")
                                             window.NavigationTreeView.SelectedNode = window.NavigationTreeView.Nodes(3).Nodes(0)
                                             Dim list As ListView = window.SettingsTabControl.TabPages(0).Controls.OfType(Of ListView)().Single()
                                             standardRows = list.Items.Count
                                             dialogTimer.Start()
                                             window.MappingAddButton.PerformClick()
                                             listed.AddRange(list.Groups(2).Items.Cast(Of ListViewItem)().Select(Function(item) item.Text & "=" & item.SubItems(2).Text))
                                             window.EditNodeButton.PerformClick()
                                             For Each item As ListViewItem In list.Items
                                                 item.Selected = item.Group Is list.Groups(2)
                                             Next
                                             editorTimer.Start()
                                             window.btnEditEntry.PerformClick()
                                         Finally
                                             window.Close()
                                         End Try
                                     End Sub
        OpenTheWindowFromTheMappingTemplatesPage(windowTimer)
        dialogTimer.Dispose()
        editorTimer.Dispose()

        Assert.Equal(14, standardRows)
        Assert.Equal({"Department=Dept"}, listed)
        Dim saved As Pelvera.XPlica.MappingSettings = Pelvera.XPlica.MappingSettings.Retrieve("Contoso columns")
        Dim column As Pelvera.XPlica.MappingColumns = saved.ColumnMapping.columns.Single()
        Assert.Equal("Department", column.Destination)
        Assert.Equal("Dept", column.Source)
        Assert.Equal("Department", edited)
    End Sub

    ' The domain page of the same window: a new (saved, empty) domain template picked shows the page with its empty grid,
    ' a pair typed in the page's boxes is added to the grid, Save writes it into the template. (A saved pair is not loaded
    ' here: the load writes its cells under hidden column names, placeholders that are not the grid table's.)
    <Fact>
    Public Sub DomainPageAddsATypedPairAndSaveWritesItIntoTheTemplate()
        Dim saved As Pelvera.XPlica.UserMappingSettings = Pelvera.XPlica.UserMappingSettings.CreateInstance("Contoso domains", False, True, False, False)
        saved.Save(False, True, False)
        Dim rows As New List(Of Integer)
        Dim windowTimer As New Timer With {.Interval = 200}
        AddHandler windowTimer.Tick, Sub()
                                         Dim window As ActivityLogExport.MappingSettingsForm = Application.OpenForms.OfType(Of ActivityLogExport.MappingSettingsForm)().SingleOrDefault()
                                         If window Is Nothing OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "StatusDialog") Then Return
                                         windowTimer.Stop()
                                         Try
                                             window.NavigationTreeView.Nodes(0).Nodes.Add("Contoso domains", "Contoso domains")
                                             window.NavigationTreeView.SelectedNode = window.NavigationTreeView.Nodes(0).Nodes(0)
                                             rows.Add(DirectCast(window.RecordsGrid.DataSource, Data.DataTable).Rows.Count)
                                             window.DetailTextBox.Text = "LEGACY"
                                             window.SearchTextBox.Text = "CONTOSO"
                                             window.DomainAddButton.PerformClick()
                                             rows.Add(DirectCast(window.RecordsGrid.DataSource, Data.DataTable).Rows.Count)
                                             window.EditNodeButton.PerformClick()
                                         Finally
                                             window.Close()
                                         End Try
                                     End Sub
        ' Closing the window asks whether to save the template again (first-commit flags); it is answered No.
        Dim messageTimer As New Timer With {.Interval = 100}
        AddHandler messageTimer.Tick, Sub()
                                          For Each open As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList()
                                              Dim no As Button = open.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.No OrElse b.Text.Replace("&", "") = "No")
                                              If no Is Nothing Then open.Close() Else no.PerformClick()
                                          Next
                                      End Sub
        messageTimer.Start()
        OpenTheWindowFromTheMappingTemplatesPage(windowTimer)
        messageTimer.Dispose()

        Assert.Equal({0, 1}, rows)
        Dim reloaded As Pelvera.XPlica.UserMappingSettings = Pelvera.XPlica.UserMappingSettings.CreateInstance("Contoso domains", False, True, False, False)
        Assert.Equal("CONTOSO", reloaded.PermissionsMapping.DomainsList.Single().Destination)
        ' The typed names are joined with the hidden table's list separator (a placeholder here).
        Assert.StartsWith("LEGACY", reloaded.PermissionsMapping.DomainsList.Single().Source)
    End Sub

    ' The list template page of the same window: a new (saved, empty) list template mapping picked shows the page with its
    ' empty grid; a source and a target template typed in the page's boxes are added as a pair; Save writes the pair into
    ' the template. (A saved pair is not loaded, edited or removed here: those write and read its cells under hidden
    ' column names, placeholders that are not the grid's.)
    <Fact>
    Public Sub ListTemplatePageAddsATypedPairAndSaveWritesItIntoTheTemplate()
        Pelvera.XPlica.ListTemplateOptionsManager.Create("Contoso lists").Save()
        Dim rows As New List(Of Integer)
        Dim windowTimer As New Timer With {.Interval = 200}
        AddHandler windowTimer.Tick, Sub()
                                         Dim window As ActivityLogExport.MappingSettingsForm = Application.OpenForms.OfType(Of ActivityLogExport.MappingSettingsForm)().SingleOrDefault()
                                         If window Is Nothing OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "StatusDialog") Then Return
                                         windowTimer.Stop()
                                         Try
                                             window.NavigationTreeView.Nodes(6).Nodes.Add("Contoso lists", "Contoso lists")
                                             window.NavigationTreeView.SelectedNode = window.NavigationTreeView.Nodes(6).Nodes(0)
                                             rows.Add(window.TemplateGrid.Rows.Count)
                                             window.ListComboBox.Text = "Announcements"
                                             window.SiteComboBox.Text = "News"
                                             window.AddTemplateButton.PerformClick()
                                             rows.Add(window.TemplateGrid.Rows.Count)
                                             window.EditNodeButton.PerformClick()
                                         Finally
                                             window.Close()
                                         End Try
                                     End Sub
        OpenTheWindowFromTheMappingTemplatesPage(windowTimer)

        Assert.Equal({0, 1}, rows)
        Dim pair As Pelvera.XPlica.TemplatePair = Pelvera.XPlica.ListTemplateOptionsManager.Retrieve("Contoso lists").Templates.MappedTemplates.Single()
        Assert.Equal("Announcements", pair.SourceListTemplate)
        Assert.Equal("News", pair.TargetListTemplate)
    End Sub

    ' The permission page of the same window: a new (saved, empty) permission mapping picked shows the page with its empty
    ' grid; a source and a target permission typed in the page's boxes are added as a pair; Save writes the pair into the
    ' template. (A saved pair is not loaded here: the load writes its cells under hidden column names, placeholders that
    ' are not the grid table's.)
    <Fact>
    Public Sub PermissionPageAddsATypedPairAndSaveWritesItIntoTheTemplate()
        Pelvera.XPlica.UserMappingSettings.CreateInstance("Contoso permissions", False, False, True, False).Save(False, False, True)
        Dim rows As New List(Of Integer)
        Dim windowTimer As New Timer With {.Interval = 200}
        AddHandler windowTimer.Tick, Sub()
                                         Dim window As ActivityLogExport.MappingSettingsForm = Application.OpenForms.OfType(Of ActivityLogExport.MappingSettingsForm)().SingleOrDefault()
                                         If window Is Nothing OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "StatusDialog") Then Return
                                         windowTimer.Stop()
                                         Try
                                             window.NavigationTreeView.Nodes(2).Nodes.Add("Contoso permissions", "Contoso permissions")
                                             window.NavigationTreeView.SelectedNode = window.NavigationTreeView.Nodes(2).Nodes(0)
                                             rows.Add(window.SiteListGrid.Rows.Count)
                                             window.PasswordTextBox.Text = "Full Control"
                                             window.UrlTextBox.Text = "Contribute"
                                             window.PermissionAddButton.PerformClick()
                                             rows.Add(window.SiteListGrid.Rows.Count)
                                             window.EditNodeButton.PerformClick()
                                         Finally
                                             window.Close()
                                         End Try
                                     End Sub
        OpenTheWindowFromTheMappingTemplatesPage(windowTimer)

        Assert.Equal({0, 1}, rows)
        Dim pair As Pelvera.XPlica.MappingPermissions = Pelvera.XPlica.UserMappingSettings.CreateInstance("Contoso permissions", False, False, True, False).PermissionsMapping.PermissionsList.Single()
        Assert.Equal("Full Control", pair.Source)
        Assert.Equal("Contribute", pair.Destination)
    End Sub

    ' The column store root of the same window: selecting it shows the column store page. (Its boxes are filled through
    ' the reporter under a hidden key, a placeholder, so only the page is checked.)
    <Fact>
    Public Sub ColumnStoreRootShowsTheColumnStorePage()
        Dim shown As TabPage = Nothing
        Dim expected As TabPage = Nothing
        Dim windowTimer As New Timer With {.Interval = 200}
        AddHandler windowTimer.Tick, Sub()
                                         Dim window As ActivityLogExport.MappingSettingsForm = Application.OpenForms.OfType(Of ActivityLogExport.MappingSettingsForm)().SingleOrDefault()
                                         If window Is Nothing OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "StatusDialog") Then Return
                                         windowTimer.Stop()
                                         Try
                                             expected = window.ColumnStoreTabPage
                                             window.NavigationTreeView.SelectedNode = window.NavigationTreeView.Nodes(7)
                                             shown = window.SettingsTabControl.TabPages.Cast(Of TabPage)().Single()
                                         Finally
                                             window.Close()
                                         End Try
                                     End Sub
        OpenTheWindowFromTheMappingTemplatesPage(windowTimer)

        Assert.Same(expected, shown)
    End Sub

    ' The column mapping dialog of the same window, a value for the property destination: the token picked in its list
    ' is the mapping's source that Save writes into the template.
    <Fact>
    Public Sub PropertyDestinationValueSavesThePickedToken()
        Pelvera.XPlica.MappingSettings.CreateInstance("Contoso columns", False).Save()
        Dim dialogTimer As New Timer With {.Interval = 200}
        AddHandler dialogTimer.Tick, Sub()
                                         Dim dialog As ActivityLogExport.ColumnMappingForm = Application.OpenForms.OfType(Of ActivityLogExport.ColumnMappingForm)().SingleOrDefault()
                                         If dialog Is Nothing Then Return
                                         dialogTimer.Stop()
                                         Try
                                             dialog.CboDestination.Text = ExportWizard.Strings2.GetPropertyText()
                                             dialog.CboSourceType.SelectedIndex = dialog.CboSourceType.FindStringExact(ExportWizard.Strings2.GetValueText())
                                             dialog.CboSource.SelectedIndex = dialog.CboSource.FindStringExact(ExportWizard.Strings2.GetCurrentYearText())
                                             dialog.SetValueButton.PerformClick()
                                         Finally
                                             dialog.Close()
                                         End Try
                                     End Sub
        Dim windowTimer As New Timer With {.Interval = 200}
        AddHandler windowTimer.Tick, Sub()
                                         Dim window As ActivityLogExport.MappingSettingsForm = Application.OpenForms.OfType(Of ActivityLogExport.MappingSettingsForm)().SingleOrDefault()
                                         If window Is Nothing OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "StatusDialog") Then Return
                                         windowTimer.Stop()
                                         Try
                                             window.NavigationTreeView.Nodes(3).Nodes.Add("Contoso columns", "Contoso columns")
                                             window.NavigationTreeView.SelectedNode = window.NavigationTreeView.Nodes(3).Nodes(0)
                                             dialogTimer.Start()
                                             window.MappingAddButton.PerformClick()
                                             window.EditNodeButton.PerformClick()
                                         Finally
                                             window.Close()
                                         End Try
                                     End Sub
        OpenTheWindowFromTheMappingTemplatesPage(windowTimer)
        dialogTimer.Dispose()

        Dim saved As Pelvera.XPlica.MappingSettings = Pelvera.XPlica.MappingSettings.Retrieve("Contoso columns")
        Dim column As Pelvera.XPlica.MappingColumns = saved.ColumnMapping.columns.Single()
        Assert.Equal(ExportWizard.Strings2.GetPropertyText(), column.Destination)
        Assert.Equal(ExportWizard.Strings2.GetCurrentYearText(), column.Source)
    End Sub

    ' The list template page of the same window: a typed pair added and saved, then the grid cleared and saved again;
    ' the template then holds no pair.
    <Fact>
    Public Sub ListTemplatePageClearedAndSavedLeavesTheTemplateEmpty()
        Pelvera.XPlica.ListTemplateOptionsManager.Create("Contoso lists").Save()
        Dim pairs As New List(Of Integer)
        Dim windowTimer As New Timer With {.Interval = 200}
        AddHandler windowTimer.Tick, Sub()
                                         Dim window As ActivityLogExport.MappingSettingsForm = Application.OpenForms.OfType(Of ActivityLogExport.MappingSettingsForm)().SingleOrDefault()
                                         If window Is Nothing OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "StatusDialog") Then Return
                                         windowTimer.Stop()
                                         Try
                                             window.NavigationTreeView.Nodes(6).Nodes.Add("Contoso lists", "Contoso lists")
                                             window.NavigationTreeView.SelectedNode = window.NavigationTreeView.Nodes(6).Nodes(0)
                                             window.ListComboBox.Text = "Announcements"
                                             window.SiteComboBox.Text = "News"
                                             window.AddTemplateButton.PerformClick()
                                             window.EditNodeButton.PerformClick()
                                             pairs.Add(Pelvera.XPlica.ListTemplateOptionsManager.Retrieve("Contoso lists").Templates.MappedTemplates.Count)
                                             window.clearListMappingsButton.PerformClick()
                                             window.EditNodeButton.PerformClick()
                                         Finally
                                             window.Close()
                                         End Try
                                     End Sub
        ' The empty save's notice and the close's save question are answered (No where asked).
        Dim messageTimer As New Timer With {.Interval = 100}
        AddHandler messageTimer.Tick, Sub()
                                          For Each open As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList()
                                              Dim no As Button = open.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.No OrElse b.Text.Replace("&", "") = "No")
                                              If no Is Nothing Then open.Close() Else no.PerformClick()
                                          Next
                                      End Sub
        messageTimer.Start()
        OpenTheWindowFromTheMappingTemplatesPage(windowTimer)
        messageTimer.Dispose()

        Assert.Equal({1}, pairs)
        Assert.Empty(Pelvera.XPlica.ListTemplateOptionsManager.Retrieve("Contoso lists").Templates.MappedTemplates)
    End Sub

    ' start → publish wizard → mapping templates page → its edit button; the window's own timer works the window.
    Private Shared Sub OpenTheWindowFromTheMappingTemplatesPage(ByVal windowTimer As Timer)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim wizard As TaskWizards.TaskWizardForm = Application.OpenForms.OfType(Of TaskWizards.TaskWizardForm)().Single()
                                   Try
                                       CType(wizard.Navigator, Pelvera.Windows.Application.UI.INavigator).ActivateView(ExportWizard.Strings2.MigrateSummaryForm())
                                       windowTimer.Start()
                                       DirectCast(wizard.Controls.Find(ExportWizard.Strings2.fys(), True)(0), Button).PerformClick()
                                   Finally
                                       wizard.DialogResult = DialogResult.Abort
                                   End Try
                               End Sub
        timer.Start()
        ListUpdater.Startup.Run({"publish", "MappingWindow", "Default"})
        timer.Dispose()
        windowTimer.Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
