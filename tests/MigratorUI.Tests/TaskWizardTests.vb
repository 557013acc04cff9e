Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.UIManagement

' Job 2 of the migrator UI (039): the task wizard as the start opens it (job 1 through the start itself: StartTests.vb),
' here LibraryTaskWizard with the migrator's TaskWizardManager as its WizardBaseObject, as ShowWizard makes it. The program data root is a folder of this test's own.
Public Class TaskWizardTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _folder)
        ' Task settings read their schedule from the scheduler; its jobs stay in the test's folder.
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", _folder)
        ' Stored credential profiles (the CredentialManagement stand-in's file) too.
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Path.Combine(_folder, "credentials.xml"))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
    End Sub

    ' Job 2 (bulk task): a task type other than "Default"/"BatchTask" opens the bulk navigator, whose first page shows
    ' the saved accounts of the task's sites.
    <Fact>
    Public Sub EditingABulkTaskShowsItsAccountsAndFinishSavesIt()
        Dim saved As TaskSettings = TaskSettings.CreateInstance("WizardJob2", "Bulk")
        saved.SourceSite.UseCurrentlyLoggedOnUser = False
        saved.SourceSite.UserContextName = "TEST\source-admin"
        Assert.True(saved.Save(True, True, False))
        File.SetLastWriteTimeUtc(saved.TaskSettingsFile, New DateTime(2000, 1, 1))

        Dim manager As New TaskWizardManager With {.TaskName = "WizardJob2", .TaskType = "Bulk", .IsNewTask = False}
        Using wizard As New Wizards.LibraryTaskWizard()
            wizard.WizardBaseObject = manager
            wizard.Show()
            Assert.IsType(Of Wizards.Navigators.BulkTaskNavigator)(wizard.Navigator)
            Dim userNames As String() = wizard.Controls.Find("UserNameTextBox", True).Select(Function(box) box.Text).ToArray()
            Assert.Contains("TEST\source-admin", userNames)

            DirectCast(wizard.Controls.Find("FinishButton", True)(0), Button).PerformClick()
            Assert.Equal(DialogResult.OK, wizard.DialogResult)
        End Using

        Assert.True(File.GetLastWriteTimeUtc(saved.TaskSettingsFile) > New DateTime(2000, 1, 1))
        Assert.Equal("TEST\source-admin", TaskSettings.CreateInstance("WizardJob2", "Bulk").SourceSite.UserContextName)
    End Sub

    ' Job 2 (batch task): reopened, the task page shows the saved accounts (no stored profile has them) and keeps them.
    <Fact>
    Public Sub EditingABatchTaskKeepsItsAccounts()
        Dim saved As TaskSettings = TaskSettings.CreateInstance("BatchJob3", "BatchTask")
        For Each site As SiteDetails In {saved.SourceSite, saved.DestinationSite}
            site.UseCurrentlyLoggedOnUser = False
            site.UserContextName = If(site Is saved.SourceSite, "TEST\source-admin", "TEST\target-admin")
        Next
        Assert.True(saved.Save(True, True, False))

        Dim manager As New TaskWizardManager With {.TaskName = "BatchJob3", .TaskType = "BatchTask", .IsNewTask = False}
        Dim wizard As New Wizards.LibraryTaskWizard()
        Try
            wizard.WizardBaseObject = manager
            wizard.Show()
            CType(wizard.Navigator, Pelvera.Windows.Application.UI.INavigator).ActivateView(Wizards.ViewNames_Vars.BA_TaskSettings)
            Dim page As Wizards.Views.TaskSettingsBatchView = wizard.Controls.Find("ContainerPanel", True)(0).Controls.OfType(Of Wizards.Views.TaskSettingsBatchView)().Single()
            Try
                page.Update()
            Catch ex As FormatException
                ' The schedule's start after the accounts (TaskSettingsBatchView.vb:1491, a placeholder format; BatchTaskJobTests).
            End Try
            Assert.True(CType(wizard.Navigator, ITaskContext).TaskSettings.Save(True, True, False))
        Finally
            Try
                wizard.Dispose()
            Catch ex As ArgumentException
                ' Mono's ComboBox disposal measures its text with a disposed font (as BatchTaskJobTests notes).
            End Try
            Application.DoEvents()
        End Try

        saved = TaskSettings.GetTaskLevelSetting("BatchJob3", "BatchTask")
        Assert.Equal("TEST\source-admin", saved.SourceSite.UserContextName)
        Assert.Equal("TEST\target-admin", saved.DestinationSite.UserContextName)
    End Sub

    ' Job 2 (batch task): reopened, the batch file page keeps the saved sheet of the workbook that its sheet list lacks
    ' (a name typed through the hidden-sheet button) and saves it back, not the workbook's first sheet.
    <Fact>
    Public Sub EditingABatchTaskKeepsASheetTheSheetListLacks()
        ' The page takes a file for a workbook by its extension, a placeholder of the string table (039's
        ' Added/ClassConstants.Wizards.vb): the workbook's name ends with it.
        Dim workbook As String = Path.Combine(_folder, "batch.ExcelFileExtensionXLSX")
        Directory.CreateDirectory(_folder)
        Dim table As New DataTable()
        table.Columns.Add("SourcePath")
        table.Columns.Add("DestinationPath")
        table.Rows.Add("SourcePath", "DestinationPath")
        table.Rows.Add("http://src/sites/a/Docs", "http://dst/sites/a/Docs")
        Pelvera.Windows.Application.Data.OpenXmlManager.Write(workbook, "Lists", table)
        Dim saved As TaskSettings = TaskSettings.CreateInstance("BatchJob5", "BatchTask")
        saved.BatchOptions.BatchFileName = workbook
        saved.BatchOptions.BatchSheetName = "Archive"
        Assert.True(saved.Save(True, True, False))

        Dim manager As New TaskWizardManager With {.TaskName = "BatchJob5", .TaskType = "BatchTask", .IsNewTask = False}
        Dim wizard As New Wizards.LibraryTaskWizard()
        Dim sheet As String
        ' The page's extraction of the sheet (ExtractBatchFile) reports that the workbook has no such sheet; this timer
        ' answers its message.
        Dim messageTimer As New Timer With {.Interval = 300}
        AddHandler messageTimer.Tick, Sub()
                                          Dim box As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                          If box IsNot Nothing Then box.Controls.OfType(Of Button)().First().PerformClick()
                                      End Sub
        Try
            wizard.WizardBaseObject = manager
            messageTimer.Start()
            wizard.Show()
            messageTimer.Dispose()
            Dim page As Wizards.Views.BatchFileView = wizard.Controls.Find("ContainerPanel", True)(0).Controls.OfType(Of Wizards.Views.BatchFileView)().Single()
            sheet = wizard.Controls.Find("cboSheetName", True)(0).Text
            page.Save()
        Finally
            Try
                wizard.Dispose()
            Catch ex As ArgumentException
                ' Mono's ComboBox disposal measures its text with a disposed font (as BatchTaskJobTests notes).
            End Try
            Application.DoEvents()
        End Try

        Assert.Equal("Archive", sheet)
        Assert.Equal("Archive", CType(wizard.Navigator, ITaskContext).TaskSettings.BatchOptions.BatchSheetName)
    End Sub

    ' Job 2 (default task) from the start: a saved task reopened shows each stored account with its password box as
    ' loaded; Next keeps the password of the account left so and saves the one typed anew, where 042's run reads them.
    <Fact>
    Public Sub ReopenedDefaultTaskKeepsItsStoredPasswordsOnNext()
        Dim saved As TaskSettings = TaskSettings.CreateInstance("WizardJob4", "Default")
        For Each site As SiteDetails In {saved.SourceSite, saved.DestinationSite}
            site.URL = "http://127.0.0.1/sites/" & If(site Is saved.SourceSite, "source", "destination")
            site.UseCurrentlyLoggedOnUser = False
            site.SaveCredential = True
            site.UserContextName = If(site Is saved.SourceSite, "TEST\source", "TEST\destination")
            Assert.True(Pelvera.DMS.ProfileManagerBase.AddProfile(site.UserContextName, site.UserContextName & "-pw"))
        Next
        Assert.True(saved.Save(True, True, False))

        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim wizard As Wizards.LibraryTaskWizard = Application.OpenForms.OfType(Of Wizards.LibraryTaskWizard)().Single()
                                   Try
                                       Dim destination As Control = wizard.Controls.Find("UserNameTextBox", True).Single(Function(box) box.Text = "TEST\destination").Parent
                                       destination.Controls.Find("PasswordTextBox", False)(0).Text = "changed-pw"
                                       Try
                                           DirectCast(wizard.Controls.Find("NextButton", True)(0), Button).PerformClick()
                                       Catch ex As Security.Cryptography.CryptographicException
                                           ' The page's connections stop at the request parity (README); the accounts are kept before.
                                       End Try
                                   Finally
                                       wizard.DialogResult = DialogResult.Abort
                                   End Try
                               End Sub
        timer.Start()
        ListUpdater.Startup.Run({"migrate", "WizardJob4", "Default"})
        timer.Dispose()

        ' What 042's run (018 TaskRunnerCore, a scheduled run) reads for the task's saved accounts.
        saved = TaskSettings.GetTaskLevelSetting("WizardJob4", "Default")
        Assert.Equal("TEST\source-pw", CType(Pelvera.DMS.ProfileManagerBase.GetNetworkCredential(saved.SourceSite.UserContextName), Net.NetworkCredential).Password)
        Assert.Equal("changed-pw", CType(Pelvera.DMS.ProfileManagerBase.GetNetworkCredential(saved.DestinationSite.UserContextName), Net.NetworkCredential).Password)
    End Sub

    ' Job 2 (conditions page): the item condition dialog the page opens stores a Created rule on a relative date, chosen
    ' from the row's operators and the date box's captions.
    <Fact>
    Public Sub ConditionDialogStoresARelativeDateRuleOnCreated()
        Dim settings As New TaskSettings()
        Using dialog As New Pelvera.XPlica.UIManagement.Dialogs.BuildConditionDialog(False, settings)
            dialog.Show()
            DirectCast(dialog.Controls.Find("Property0", True)(0), ComboBox).SelectedIndex = 0
            Dim operatorBox As ComboBox = DirectCast(dialog.Controls.Find("Operator0", True)(0), ComboBox)
            Assert.Contains(Pelvera.XPlica.UIManagement.Dialogs.Operators.ModifiedDate, operatorBox.Items.Cast(Of String)())
            operatorBox.SelectedItem = Pelvera.XPlica.UIManagement.Dialogs.Operators.ModifiedDate
            Dim dateBox As ComboBox = DirectCast(dialog.Controls.Find("cboModifiedDateValue0", True)(0), ComboBox)
            Assert.Contains(Pelvera.XPlica.UIManagement.Dialogs.DialogCaptions.IsToday, dateBox.Items.Cast(Of String)())
            dateBox.SelectedItem = Pelvera.XPlica.UIManagement.Dialogs.DialogCaptions.IsToday
            DirectCast(dialog.Controls.Find("OK_Button", True)(0), Button).PerformClick()
        End Using

        Assert.Contains(Pelvera.XPlica.UIManagement.Dialogs.DialogCaptions.IsToday, Assert.Single(settings.ItemMetadataRules).InternalRule)
    End Sub

    ' Job 2 (conditions page): a date rule with the equal operator is queried for the picked date, not for an empty field.
    <Fact>
    Public Sub ConditionDialogQueriesAnEqualDateRuleForThePickedDate()
        Using dialog As New Pelvera.XPlica.UIManagement.Dialogs.BuildConditionDialog(False, New TaskSettings())
            dialog.Show()
            DirectCast(dialog.Controls.Find("Property0", True)(0), ComboBox).SelectedIndex = 0
            DirectCast(dialog.Controls.Find("Operator0", True)(0), ComboBox).SelectedItem = Pelvera.XPlica.UIManagement.Dialogs.Operators.eq
            DirectCast(dialog.Controls.Find("OK_Button", True)(0), Button).PerformClick()

            Assert.Contains("<" & Pelvera.XPlica.UIManagement.Dialogs.CamlCreationFields.Eq, dialog.Query)
            Assert.DoesNotContain(Pelvera.XPlica.UIManagement.Dialogs.CamlCreationFields.IsNull, dialog.Query)
        End Using
    End Sub

    ' Job 2 (conditions page): a site rule with a sub-rule keeps it when the page loads and saves in advanced mode.
    <Fact>
    Public Sub ConditionPageKeepsTheSubRuleOfASiteRule()
        Dim settings As New TaskSettings()
        settings.IsBasicFilter = False
        Dim rule As New MigrationRules("Title equals A", "Title|Eq|A")
        rule.SubRules = New MetadataSubRules With {.DisplayName = "Modified", .InternalName = "Modified", .Operator = "Eq", .Value = "2020-01-02", .Type = "DateTime", .Relation = "And"}
        settings.WebMetadataRules.Add(rule)
        Using page As New Wizards.Views.ConditionPageView("Conditions", settings)
            page.Load()
            page.Save()
        End Using

        Dim saved As MetadataSubRules = Assert.Single(settings.WebMetadataRules).SubRules
        Assert.NotNull(saved)
        Assert.Equal("2020-01-02", saved.Value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Nothing)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
