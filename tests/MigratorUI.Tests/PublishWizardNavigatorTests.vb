Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

' Job 2 of the migrator UI (039), the publish wizard, from the start (starts/ListUpdater, Startup.Migrator.vb) behind
' its licence check (Startup.Run): "publish <task> <task type>" → TaskWizards.FileExportTask.ShowWizard → TaskWizardForm,
' whose navigator App.ExportTasks.ExportTaskView walks the ExportWizard pages. The program data root is a folder of this
' test's own.
Public Class PublishWizardNavigatorTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _folder)
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", _folder)
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
    End Sub

    ' The wizard opens on the navigator's first page; Next shows the source site page. The test begins behind the site
    ' sign-in (a connected site): each later page of the navigator's list opens as the navigator activates it (the site
    ' selection page, which waits for its browser form, aside), the task is named on the last one and Finish saves it.
    <Fact>
    Public Sub PublishVerbWalksThePagesAndFinishSavesTheTask()
        Dim pages As New List(Of String)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim wizard As TaskWizards.TaskWizardForm = Application.OpenForms.OfType(Of TaskWizards.TaskWizardForm)().Single()
                                   Try
                                       Dim panel As Control = wizard.Controls.Find("ContainerPanel", True)(0)
                                       Dim shownPage As Func(Of String) = Function() panel.Controls.Cast(Of Control)().Single(Function(c) c.Visible).GetType().Name
                                       pages.Add(shownPage())
                                       DirectCast(wizard.Controls.Find("NextButton", True)(0), Button).PerformClick()
                                       pages.Add(shownPage())
                                       Dim navigator As Pelvera.Windows.Application.UI.INavigator = CType(wizard.Navigator, Pelvera.Windows.Application.UI.INavigator)
                                       For Each key As String In {ExportWizard.Strings2.MigrateMappingGridForm(), ExportWizard.Strings2.MigrateSharePointDBSourceForm(), ExportWizard.Strings2.ListSelectForm(),
                                                                  ExportWizard.Strings2.MigrateSharePointOnlineSourceForm(), ExportWizard.Strings2.MigrateSummaryForm(), ExportWizard.Strings2.MigrateTestConnectionDBSources(),
                                                                  ExportWizard.Strings2.MigrateXPlica(), ExportWizard.Strings2.MigrateOnlineManagement(), ExportWizard.Strings2.MigrateXPlicaSearchSettings(),
                                                                  ExportWizard.Strings2.MigrateImportSettingsForm(), ExportWizard.Strings2.MigrateUseConnectionSettingsForm(), ExportWizard.Strings2.ExportToXmlSettings()}
                                           navigator.ActivateView(key)
                                           pages.Add(shownPage())
                                       Next
                                       wizard.Controls.Find(ExportWizard.Strings2.fto(), True)(0).Text = "PublishJob2"
                                       DirectCast(wizard.Controls.Find("FinishButton", True)(0), Button).PerformClick()
                                   Finally
                                       If wizard.DialogResult = DialogResult.None Then wizard.DialogResult = DialogResult.Abort
                                   End Try
                               End Sub
        timer.Start()
        Dim finished As Boolean = ListUpdater.Startup.Run({"publish", "PublishJob2", "Default"})
        timer.Dispose()

        Assert.Equal({"ExportViewDh", "SourceSitePage", "DestinationSitePage", "SharePointOptionsPage", "ExportVersionPage", "SharePointColumnsPage",
                      "MappingTemplatesPage", "MetadataLookupPage", "SharePointViewsPage", "PermissionsPage", "ExportViewBmpzuz", "ItemOptionsPage",
                      "MigrationRulesPage", "AuthenticationSchedulePage"}, pages)
        Assert.True(finished)
        Dim saved As TaskSettings = TaskSettings.GetTaskLevelSetting("PublishJob2", "Default")
        Assert.True(File.Exists(saved.TaskSettingsFile))
        Assert.Equal("PublishJob2", saved.TaskName)
    End Sub

    ' A saved task reopened by name: the wizard edits the saved settings (the mapping templates page shows the task's
    ' saved column template, not the default a new task gets) and Finish saves them again under that name.
    <Fact>
    Public Sub PublishVerbReopensASavedTaskByName()
        Dim created As TaskSettings = TaskSettings.CreateInstance("PublishSaved", "Default")
        created.Lookup.ColumnMappingTemplate = ExportWizard.Strings2.dcn()
        created.Save(True, True, False)
        Dim shownTemplate As Object = Nothing
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim wizard As TaskWizards.TaskWizardForm = Application.OpenForms.OfType(Of TaskWizards.TaskWizardForm)().Single()
                                   Try
                                       Dim navigator As Pelvera.Windows.Application.UI.INavigator = CType(wizard.Navigator, Pelvera.Windows.Application.UI.INavigator)
                                       navigator.ActivateView(ExportWizard.Strings2.MigrateSummaryForm())
                                       Application.DoEvents()
                                       shownTemplate = DirectCast(wizard.Controls.Find(ExportWizard.Strings2.fzk(), True)(0), ComboBox).SelectedItem
                                       navigator.ActivateView(ExportWizard.Strings2.ExportToXmlSettings())
                                       DirectCast(wizard.Controls.Find("FinishButton", True)(0), Button).PerformClick()
                                   Finally
                                       If wizard.DialogResult = DialogResult.None Then wizard.DialogResult = DialogResult.Abort
                                   End Try
                               End Sub
        timer.Start()
        Dim finished As Boolean = ListUpdater.Startup.Run({"publish", "PublishSaved", "Default"})
        timer.Dispose()

        Assert.Equal(ExportWizard.Strings2.dcn(), shownTemplate)
        Assert.True(finished)
        Assert.Equal(ExportWizard.Strings2.dcn(), TaskSettings.GetTaskLevelSetting("PublishSaved", "Default").Lookup.ColumnMappingTemplate)
    End Sub

    ' Job 5 in the publish wizard: its mapping templates page creates the default column mapping template where the
    ' templates are kept (part 035's template folder) and offers it; Next stores the chosen template in the task, which
    ' Finish saves.
    <Fact>
    Public Sub MappingTemplatesPageOffersTheDefaultTemplateAndTheTaskKeepsIt()
        Dim offered As New List(Of String)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim wizard As TaskWizards.TaskWizardForm = Application.OpenForms.OfType(Of TaskWizards.TaskWizardForm)().Single()
                                   Try
                                       Dim navigator As Pelvera.Windows.Application.UI.INavigator = CType(wizard.Navigator, Pelvera.Windows.Application.UI.INavigator)
                                       navigator.ActivateView(ExportWizard.Strings2.MigrateSummaryForm())
                                       Application.DoEvents()
                                       Dim columns As ComboBox = DirectCast(wizard.Controls.Find(ExportWizard.Strings2.fzk(), True)(0), ComboBox)
                                       offered.AddRange(columns.Items.Cast(Of Object)().Select(Function(item) item.ToString()))
                                       DirectCast(wizard.Controls.Find("NextButton", True)(0), Button).PerformClick()
                                       navigator.ActivateView(ExportWizard.Strings2.ExportToXmlSettings())
                                       wizard.Controls.Find(ExportWizard.Strings2.fto(), True)(0).Text = "PublishJob5"
                                       DirectCast(wizard.Controls.Find("FinishButton", True)(0), Button).PerformClick()
                                   Finally
                                       If wizard.DialogResult = DialogResult.None Then wizard.DialogResult = DialogResult.Abort
                                   End Try
                               End Sub
        timer.Start()
        Dim finished As Boolean = ListUpdater.Startup.Run({"publish", "PublishJob5", "Default"})
        timer.Dispose()

        Assert.Contains(ExportWizard.Strings2.dcm(), offered)
        Assert.True(Pelvera.XPlica.MappingSettings.Exists(ExportWizard.Strings2.dcm()))
        Assert.True(finished)
        Dim saved As TaskSettings = TaskSettings.GetTaskLevelSetting("PublishJob5", "Default")
        Assert.True(File.Exists(saved.TaskSettingsFile))
        Assert.Equal(ExportWizard.Strings2.dcm(), saved.Lookup.ColumnMappingTemplate)
    End Sub

    ' Job 5's window: the mapping templates page opens the mapping templates window (ActivityLogExport.MappingSettingsForm)
    ' from its edit button; its tree holds the template groups: the domain group names itself in the window's banner, a
    ' group of templates shows the select-a-template page.
    <Fact>
    Public Sub MappingTemplatesPageOpensTheTemplatesWindow()
        Dim shownPages As New List(Of String)
        Dim groups As Integer
        ' The window is modal inside the wizard: a second timer works it from the window's message loop.
        Dim windowTimer As New Timer With {.Interval = 200}
        AddHandler windowTimer.Tick, Sub()
                                         If Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "StatusDialog") Then Return
                                         windowTimer.Stop()
                                         Dim window As ActivityLogExport.MappingSettingsForm = Application.OpenForms.OfType(Of ActivityLogExport.MappingSettingsForm)().Single()
                                         Try
                                             groups = window.NavigationTreeView.Nodes.Count
                                             window.NavigationTreeView.SelectedNode = window.NavigationTreeView.Nodes(0)
                                             shownPages.Add(window.SettingsTypeLabel.Text)
                                             window.NavigationTreeView.SelectedNode = window.NavigationTreeView.Nodes(3)
                                             shownPages.Add(window.SettingsTabControl.TabPages.Cast(Of TabPage)().Single().Name)
                                         Finally
                                             window.Close()
                                         End Try
                                     End Sub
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
        ListUpdater.Startup.Run({"publish", "PublishWindow", "Default"})
        timer.Dispose()
        windowTimer.Dispose()

        Assert.Equal(8, groups)
        Assert.Equal({ExportWizard.Strings2.SETTINGS_Domain(), "SelectNodeTabPage"}, shownPages)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
