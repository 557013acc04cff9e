Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.UIManagement

' Job 1 of the migrator UI (039) from the start (starts/ListUpdater, Startup.Migrator.vb), behind its licence check
' (Startup.Run): "migrate <task> <task type>" opens the migrator's task wizard. The program data root is a folder of
' this test's own.
Public Class StartTests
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

    ' A task name that no saved task has opens the library-to-library wizard for a new task on its credential page; the
    ' task is named on its last page and Finish saves it where 042's runner reads it (TaskSettings.GetTaskLevelSetting).
    <Fact>
    Public Sub MigrateVerbOpensTheWizardForANewTaskAndFinishSavesIt()
        Dim firstPageShown As Boolean
        ' The wizard is modal: once it is up, the test works it from a timer of the same message loop.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim wizard As Wizards.LibraryTaskWizard = Application.OpenForms.OfType(Of Wizards.LibraryTaskWizard)().Single()
                                   Try
                                       firstPageShown = TypeOf wizard.Navigator Is Wizards.Navigators.DefaultTaskNavigator AndAlso wizard.Controls.Find("UrlTextBox", True).Length = 2 AndAlso wizard.WizardBaseObject.IsNewTask
                                       ' Both accounts typed on the credential page; its Save (Next's) keeps them, then stops as it
                                       ' makes the request parity for its connections (placeholder key values, README).
                                       For Each box As TextBox In wizard.Controls.Find("UserNameTextBox", True).OfType(Of TextBox)()
                                           Dim account As Control = box.Parent
                                           CType(account.Controls.Find("CurrentUserCheckBox", False)(0), CheckBox).Checked = False
                                           account.Controls.Find("UrlTextBox", False)(0).Text = "http://127.0.0.1/sites" & account.Text
                                           box.Text = "TEST\" & account.Text.TrimStart("_"c)
                                           account.Controls.Find("PasswordTextBox", False)(0).Text = account.Text & "-pw"
                                       Next
                                       Try
                                           CType(wizard.Controls.Find("ContainerPanel", True)(0).Controls.Cast(Of Control)().Single(Function(c) c.Visible), Wizards.Views.CrendentialView).Save()
                                       Catch ex As Security.Cryptography.CryptographicException
                                       End Try
                                       ' The test begins behind that stop, on the task settings page, as the navigator activates it.
                                       CType(wizard.Navigator, Pelvera.Windows.Application.UI.INavigator).ActivateView("TaskSettingsViewName")
                                       wizard.Controls.Find("txtExportTaskName", True)(0).Text = "WizardJob1"
                                       DirectCast(wizard.Controls.Find("FinishButton", True)(0), Button).PerformClick()
                                   Finally
                                       ' Whatever failed, the modal wizard is closed so that the test ends.
                                       If wizard.DialogResult = DialogResult.None Then wizard.DialogResult = DialogResult.Abort
                                   End Try
                               End Sub
        timer.Start()
        Dim finished As Boolean = ListUpdater.Startup.Run({"migrate", "WizardJob1", "Default"})
        timer.Dispose()

        Assert.True(finished)
        Assert.True(firstPageShown)
        Dim saved As TaskSettings = TaskSettings.GetTaskLevelSetting("WizardJob1", "Default")
        Assert.Equal("WizardJob1", saved.TaskName)
        Assert.Equal("Default", saved.TaskType)
        Assert.Equal("TEST\source", saved.SourceSite.UserContextName)
        Assert.Equal("TEST\destination", saved.DestinationSite.UserContextName)
        ' What 042's run (018 TaskRunnerCore, a scheduled run) reads for the task's saved account.
        Dim stored As Net.NetworkCredential = CType(Pelvera.DMS.ProfileManagerBase.GetNetworkCredential(saved.DestinationSite.UserContextName), Net.NetworkCredential)
        Assert.Equal("destination", stored.UserName)
        Assert.Equal("_destination-pw", stored.Password)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Nothing)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
