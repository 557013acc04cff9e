Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

' Job 2 of the migrator UI (039), a bulk task in the publish wizard, from the start (starts/ListUpdater,
' Startup.Migrator.vb) behind its licence check: "publish <task> <task type>" → TaskWizards.FileExportTask.ShowWizard →
' TaskWizardForm, whose navigator for a type other than "Default"/"BatchTask" is App.ExportTasks.BulkWebTaskView. The
' program data root is a folder of this test's own.
Public Class BulkWebTaskTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _folder)
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", _folder)
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
    End Sub

    ' A saved bulk task with retry lists the general settings page (the task's BulkGeneralSettings); choosing "none"
    ' there drops the version and user info pages (the security page, which the navigator's start added after them,
    ' stays), so Next goes to the security page, then to the task page, and Finish saves the choice. The test begins
    ' behind the site sign-in pages (a connected site), as the other publish wizard tests do.
    <Fact>
    Public Sub BulkTaskWithoutDescendantsSkipsTheVersionAndUserPagesAndFinishSavesIt()
        Dim created As TaskSettings = TaskSettings.CreateInstance("PublishBulk", "Bulk")
        created.retry.option = RetrySettings.retry.Yes
        Assert.True(created.Save(True, True, False))
        Dim pages As New List(Of String)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim wizard As TaskWizards.TaskWizardForm = Application.OpenForms.OfType(Of TaskWizards.TaskWizardForm)().Single()
                                   Try
                                       Dim panel As Control = wizard.Controls.Find("ContainerPanel", True)(0)
                                       Dim shownPage As Func(Of String) = Function() panel.Controls.Cast(Of Control)().Single(Function(c) c.Visible).GetType().Name
                                       pages.Add(shownPage())
                                       CType(wizard.Navigator, Pelvera.Windows.Application.UI.INavigator).ActivateView(ExportWizard.Strings2.hbk())
                                       pages.Add(shownPage())
                                       DirectCast(wizard.Controls.Find("MigrateNoneOption", True)(0), RadioButton).Checked = True
                                       DirectCast(wizard.Controls.Find("NextButton", True)(0), Button).PerformClick()
                                       pages.Add(shownPage())
                                       DirectCast(wizard.Controls.Find("NextButton", True)(0), Button).PerformClick()
                                       pages.Add(shownPage())
                                       DirectCast(wizard.Controls.Find("FinishButton", True)(0), Button).PerformClick()
                                   Finally
                                       If wizard.DialogResult = DialogResult.None Then wizard.DialogResult = DialogResult.Abort
                                   End Try
                               End Sub
        timer.Start()
        Dim finished As Boolean = ListUpdater.Startup.Run({"publish", "PublishBulk", "Bulk"})
        timer.Dispose()

        Assert.Equal({"ExportViewDh", "BulkGeneralSettingsView", "BulkExportSecurityPage", "AuthenticationSchedulePage"}, pages)
        Assert.True(finished)
        Assert.Equal(BulkGeneralSettings.IncludeDescendants.None, TaskSettings.CreateInstance("PublishBulk", "Bulk").BulkGeneralSettings.option)
    End Sub

    ' A batch task opens the web copy navigator: Next walks its first steps (the site and batch file steps, then the
    ' SharePoint options page), and Finish on its task page saves the task under its type.
    <Fact>
    Public Sub BatchTaskOpensTheWebCopyStepsAndFinishSavesIt()
        Dim pages As New List(Of String)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim wizard As TaskWizards.TaskWizardForm = Application.OpenForms.OfType(Of TaskWizards.TaskWizardForm)().Single()
                                   Try
                                       Dim panel As Control = wizard.Controls.Find("ContainerPanel", True)(0)
                                       Dim shownPage As Func(Of String) = Function() panel.Controls.Cast(Of Control)().Single(Function(c) c.Visible).GetType().Name
                                       pages.Add(shownPage())
                                       For i As Integer = 1 To 4
                                           DirectCast(wizard.Controls.Find("NextButton", True)(0), Button).PerformClick()
                                           pages.Add(shownPage())
                                       Next
                                       CType(wizard.Navigator, Pelvera.Windows.Application.UI.INavigator).ActivateView(ExportWizard.Strings2.fyc())
                                       pages.Add(shownPage())
                                       wizard.Controls.Find(ExportWizard.Strings2.fto(), True)(0).Text = "PublishBatch"
                                       DirectCast(wizard.Controls.Find("FinishButton", True)(0), Button).PerformClick()
                                   Finally
                                       If wizard.DialogResult = DialogResult.None Then wizard.DialogResult = DialogResult.Abort
                                   End Try
                               End Sub
        timer.Start()
        Dim finished As Boolean = ListUpdater.Startup.Run({"publish", "PublishBatch", "BatchTask"})
        timer.Dispose()

        Assert.Equal({"ExportViewDh", "WebCopySitePage", "BatchFileStepPage", "SharePointOptionsPage", "ExportVersionPage", "AuthenticationSchedulePage"}, pages)
        Assert.True(finished)
        Assert.True(File.Exists(TaskSettings.GetTaskLevelSetting("PublishBatch", "BatchTask").TaskSettingsFile))
    End Sub

    ' Next on a changed general settings page resets the later pages built from it: the user info page, shown before with
    ' a choice left unsaved, loads the task's saved choice again when it is shown next.
    <Fact>
    Public Sub ChangedGeneralSettingsReloadTheUserInfoPage()
        Dim created As TaskSettings = TaskSettings.CreateInstance("PublishBulkReset", "Bulk")
        created.retry.option = RetrySettings.retry.Yes
        created.BulkImportUserOptions.option = BulkImportUserInfoOptions.UserInfoOptions.SetToSystemAccount
        Assert.True(created.Save(True, True, False))
        Dim systemAccountShown As Boolean() = New Boolean(1) {}
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim wizard As TaskWizards.TaskWizardForm = Application.OpenForms.OfType(Of TaskWizards.TaskWizardForm)().Single()
                                   Try
                                       Dim navigator As Pelvera.Windows.Application.UI.INavigator = CType(wizard.Navigator, Pelvera.Windows.Application.UI.INavigator)
                                       Dim radio As Func(Of String, RadioButton) = Function(name) DirectCast(wizard.Controls.Find(name, True)(0), RadioButton)
                                       navigator.ActivateView(ExportWizard.Strings2.hbh())
                                       systemAccountShown(0) = radio("SystemAccountOption").Checked
                                       radio("NoneUserOption").Checked = True
                                       navigator.ActivateView(ExportWizard.Strings2.hbk())
                                       DirectCast(wizard.Controls.Find("NextButton", True)(0), Button).PerformClick()
                                       navigator.ActivateView(ExportWizard.Strings2.hbh())
                                       systemAccountShown(1) = radio("SystemAccountOption").Checked
                                   Finally
                                       If wizard.DialogResult = DialogResult.None Then wizard.DialogResult = DialogResult.Abort
                                   End Try
                               End Sub
        timer.Start()
        ListUpdater.Startup.Run({"publish", "PublishBulkReset", "Bulk"})
        timer.Dispose()

        Assert.Equal({True, True}, systemAccountShown)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
