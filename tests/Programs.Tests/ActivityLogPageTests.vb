Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Jobs 1/2, the last page of the new-task wizard (App/Filters/ActivityLogPage, which every TaskWizard2 navigator adds
''' last): shown, it prepares the task's activity-log folder and e-mail settings; written back, it points the task's
''' activity log at the runs' activity folder and the wizard's session at the task's program folder, and the task keeps
''' these settings when it is saved and read again.
''' </summary>
Public Class ActivityLogPageTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "activity-log-page-" & Guid.NewGuid().ToString("N"))

    ''' <summary>A navigator holding the task that adds the page last, as the TaskWizard2 navigators do.</summary>
    Private NotInheritable Class PageNavigator
        Inherits AppEnvironmentHost.IWizardPageNavigator
        Implements ImportModel.ITaskSettingsOwner

        Private ReadOnly _page As WizardFramework.WizardPageBase

        Public Sub New(ByVal task As ImportModel.ContentSource, ByVal page As WizardFramework.WizardPageBase)
            Tasksettings = task
            _page = page
        End Sub

        Public Overrides Sub Initialize()
            AddPage(_page)
        End Sub

        Public Property Tasksettings As ImportModel.ContentSource Implements ImportModel.ITaskSettingsReceiver.Tasksettings
    End Class

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    <Fact>
    Public Sub LastPagePreparesAndKeepsTheTasksLogAndMailSettings()
        Dim logFolder As String = Path.Combine(_root, "logs", "Mail check")
        Dim task As New ImportModel.ContentSource("", TaskTypes.MigrationTask)
        task.TaskName = "Mail check"
        task.ActivityLogPath = logFolder
        task.UserMailAddress = "owner@example.com"
        task.DoProcessFiles = True
        task.ActionOnSourceDocument = "Move"

        Dim session As New TaskWizard.TaskConfigurator() With {.ApplicationPath = Path.Combine(_root, "other")}
        Dim page As New App.Filters.ActivityLogPage()
        Dim navigator As New PageNavigator(task, page)
        navigator.SetWizardBaseObject(session)
        navigator.Initialize()
        Using host As New Form()
            Dim panel As New Panel With {.Dock = DockStyle.Fill}
            host.Controls.Add(panel)
            host.Show()
            navigator.PopulatePageContainerPanelControls(panel)
            Application.DoEvents()

            ' Shown: the log folder exists and the e-mail settings carry the task's action and address.
            Assert.True(Directory.Exists(logFolder))
            Assert.Equal("Move", task.Emailsettings.Action)
            Assert.Equal("owner@example.com", task.Emailsettings.Recipient)

            ' Finish writes the changed page back (the navigators mark a changed page dirty).
            navigator.SetDirty(page)
            Assert.True(navigator.Navigate(Pelvera.DocKIT.PageNavigation.Finish))
        End Using

        Assert.Equal(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, task.ActivityLogPath)
        Assert.Equal(task.ApplicationPath, session.ApplicationPath)

        Assert.True(task.Save())
        Dim saved As New ImportModel.ContentSource("Mail check", TaskTypes.MigrationTask)
        Assert.Equal(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, saved.ActivityLogPath)
        Assert.Equal("owner@example.com", saved.UserMailAddress)
        Assert.True(saved.DoProcessFiles)
        Assert.Equal("Move", saved.ActionOnSourceDocument)
    End Sub

End Class
