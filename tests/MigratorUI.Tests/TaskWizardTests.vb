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

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
