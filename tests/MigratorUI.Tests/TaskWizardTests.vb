Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.UIManagement

' Job 1 of the migrator UI (039): the task wizard as the start opens it through the migrator's TaskWizardManager
' (LibraryTaskWizard with the manager as its WizardBaseObject). The program data root is a folder of this test's own.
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

    <Fact>
    Public Sub EditingADefaultTaskShowsItsSitesAndFinishSavesIt()
        Dim saved As TaskSettings = TaskSettings.CreateInstance("WizardJob1", "Default")
        saved.SourceSite.URL = "http://source.test.local/sites/a"
        saved.DestinationSite.URL = "http://target.test.local/sites/b"
        Assert.True(saved.Save(True, True, False))
        Dim taskFile As String = saved.TaskSettingsFile
        File.SetLastWriteTimeUtc(taskFile, New DateTime(2000, 1, 1))

        Dim manager As New TaskWizardManager With {.TaskName = "WizardJob1", .TaskType = "Default", .IsNewTask = False}
        Using wizard As New Wizards.LibraryTaskWizard()
            wizard.WizardBaseObject = manager
            wizard.Show()
            Assert.IsType(Of Wizards.Navigators.DefaultTaskNavigator)(wizard.Navigator)
            Dim urls As String() = wizard.Controls.Find("UrlTextBox", True).Select(Function(box) box.Text).ToArray()
            Assert.Contains("http://source.test.local/sites/a", urls)
            Assert.Contains("http://target.test.local/sites/b", urls)

            DirectCast(wizard.Controls.Find("FinishButton", True)(0), Button).PerformClick()
            Assert.Equal(DialogResult.OK, wizard.DialogResult)
        End Using

        Assert.Equal("WizardJob1", manager.TaskName)
        Assert.True(File.GetLastWriteTimeUtc(taskFile) > New DateTime(2000, 1, 1))
        Assert.Equal("http://target.test.local/sites/b", TaskSettings.CreateInstance("WizardJob1", "Default").DestinationSite.URL)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
